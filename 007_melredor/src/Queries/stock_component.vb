' Describes one row of a stock-component link: the stock numbers of the parent item and of its
' component, the link row's own number, and the stock code of each item. Rows are filled directly
' into the backing fields, either from a name-keyed dictionary or from a data reader through a
' column-name-to-ordinal map. Because loading bypasses the property setters, it raises no change
' notifications. The entity reports no table, primary key or key column, and its data comes only
' from the joined select and count SQL below.
Imports System.Runtime.Serialization
Imports melredor.MelreDor

Namespace Queries

''' <summary>
''' stock_component entity class
''' </summary>
Public Class stock_component
	Inherits DDBaseGeneric(Of stock_component)

	''' <summary>
	''' Backing fields hold Nothing for SQL NULL. The three loaders write these fields directly, and
	''' only the property setters call PropertyHasChanged.
	''' </summary>
	Private _componentof_stcode As String
	Private _component_stockno As Integer?
	Private _stmaster_component_no As Integer?
	Private _componentof_stockno As Integer?
	Private _component_stcode As String

	<IgnoreDataMember()>
	Public ReadOnly Property __qhash() As String
		Get
			Return "de1f9c3ea2814cd9af2fed7c622722f431abf936"
		End Get
	End Property

	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __table() As String
		Get
			' No single table backs this entity, because rows come from the two-way join in
			' __SQL_Select_All.
			Return Nothing
		End Get
	End Property

	<IgnoreDataMember()>
	Public Overrides Property __primarykey() As Object
		Get
			' Reads always return Nothing, and the empty setter discards any value assigned.
			Return Nothing
		End Get
		Set(ByVal Value As Object)
		End Set
	End Property

	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return ""
		End Get
	End Property

	<DataMember()>
	Public Overridable Property componentof_stcode() As String
		Get
			Return _componentof_stcode
		End Get
		Set(ByVal Value As String)
			' Null-to-null is no change, and otherwise Equals compares content. For example,
			' setting "A1" over "A1" does nothing, while setting Nothing over "A1" stores Nothing
			' and notifies.
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If Not _componentof_stcode Is Nothing Then changed = True
			Else
				If Not Value.Equals(_componentof_stcode) Then changed = True
			End If
			If changed = True Then
				_componentof_stcode = Value
				PropertyHasChanged("componentof_stcode")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property component_stockno() As Integer?
		Get
			Return _component_stockno
		End Get
		Set(ByVal Value As Integer?)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If Not _component_stockno Is Nothing Then changed = True
			Else
				' Value is non-null here. If the field is Nothing, Equals returns False, so
				' setting 5 over Nothing counts as a change, while setting 5 over 5 does not.
				If Not Value.Equals(_component_stockno) Then changed = True
			End If
			If changed = True Then
				_component_stockno = Value
				PropertyHasChanged("component_stockno")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property stmaster_component_no() As Integer?
		Get
			Return _stmaster_component_no
		End Get
		Set(ByVal Value As Integer?)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If Not _stmaster_component_no Is Nothing Then changed = True
			Else
				If Not Value.Equals(_stmaster_component_no) Then changed = True
			End If
			If changed = True Then
				_stmaster_component_no = Value
				PropertyHasChanged("stmaster_component_no")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property componentof_stockno() As Integer?
		Get
			Return _componentof_stockno
		End Get
		Set(ByVal Value As Integer?)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If Not _componentof_stockno Is Nothing Then changed = True
			Else
				If Not Value.Equals(_componentof_stockno) Then changed = True
			End If
			If changed = True Then
				_componentof_stockno = Value
				PropertyHasChanged("componentof_stockno")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property component_stcode() As String
		Get
			Return _component_stcode
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If Not _component_stcode Is Nothing Then changed = True
			Else
				If Not Value.Equals(_component_stcode) Then changed = True
			End If
			If changed = True Then
				_component_stcode = Value
				PropertyHasChanged("component_stcode")
			End If
		End Set
	End Property

	''' <summary>
	''' Maps each of the five column names used as keys by the other methods to its CLR type. Both
	''' strings and nullable integers are listed.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim d As New Dictionary(Of String, Type)(5)
		d("componentof_stcode") = GetType(String)
		d("component_stockno") = GetType(Integer?)
		d("stmaster_component_no") = GetType(Integer?)
		d("componentof_stockno") = GetType(Integer?)
		d("component_stcode") = GetType(String)
		Return d
	End Function

	''' <summary>
	''' Only keys present in dict are applied, so a missing key leaves that field at its current
	''' value. DBNull.Value becomes Nothing.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		Dim value As Object = Nothing
		If dict.TryGetValue("componentof_stcode", value) Then
			If value Is DBNull.Value Then
				_componentof_stcode = Nothing
			Else
				_componentof_stcode = CStr(value)
			End If
		End If
		If dict.TryGetValue("component_stockno", value) Then
			If value Is DBNull.Value Then
				_component_stockno = Nothing
			Else
				_component_stockno = CType(value, Integer?)
			End If
		End If
		If dict.TryGetValue("stmaster_component_no", value) Then
			If value Is DBNull.Value Then
				_stmaster_component_no = Nothing
			Else
				_stmaster_component_no = CType(value, Integer?)
			End If
		End If
		If dict.TryGetValue("componentof_stockno", value) Then
			If value Is DBNull.Value Then
				_componentof_stockno = Nothing
			Else
				_componentof_stockno = CType(value, Integer?)
			End If
		End If
		If dict.TryGetValue("component_stcode", value) Then
			If value Is DBNull.Value Then
				_component_stcode = Nothing
			Else
				_component_stcode = CStr(value)
			End If
		End If
	End Sub

	''' <summary>
	''' Always emits all five keys. Null fields are stored as Nothing, not DBNull.Value.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(5)
		dict("componentof_stcode") = _componentof_stcode
		dict("component_stockno") = _component_stockno
		dict("stmaster_component_no") = _stmaster_component_no
		dict("componentof_stockno") = _componentof_stockno
		dict("component_stcode") = _component_stcode
		Return dict
	End Function

	''' <summary>
	''' colidx gives the reader ordinal for each column name, and names absent from it are skipped.
	''' IsDBNull is checked first because GetString and GetInt32 throw on a NULL column. For
	''' example, a NULL COMPONENT_STOCKNO leaves _component_stockno as Nothing.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("componentof_stcode", idx) Then
			If reader.IsDBNull(idx) Then
				_componentof_stcode = Nothing
			Else
				_componentof_stcode = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("component_stockno", idx) Then
			If reader.IsDBNull(idx) Then
				_component_stockno = Nothing
			Else
				_component_stockno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("stmaster_component_no", idx) Then
			If reader.IsDBNull(idx) Then
				_stmaster_component_no = Nothing
			Else
				_stmaster_component_no = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("componentof_stockno", idx) Then
			If reader.IsDBNull(idx) Then
				_componentof_stockno = Nothing
			Else
				_componentof_stockno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("component_stcode", idx) Then
			If reader.IsDBNull(idx) Then
				_component_stcode = Nothing
			Else
				_component_stcode = reader.GetString(idx)
			End If
		End If
	End Sub

#Region " database support methods "

	' dynamic SQL support code
	''' <summary>
	''' SQL to select data for entity
	''' </summary>
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __SQL_Select_All() As String
		Get
			' STMASTER is joined twice under two aliases so each link row carries both stock
			' codes. Because the joins are INNER JOINs, a link row whose parent or component stock
			' number has no STMASTER row is left out.
			Return <sql><![CDATA[SELECT
  componentof.STCODE AS componentof_STCODE,
  STMASTER_COMPONENT.COMPONENT_STOCKNO,
  STMASTER_COMPONENT.STMASTER_COMPONENT_NO,
  STMASTER_COMPONENT.COMPONENTOF_STOCKNO,
  component.STCODE AS component_STCODE
FROM
  STMASTER_COMPONENT
  INNER JOIN STMASTER componentof ON STMASTER_COMPONENT.COMPONENTOF_STOCKNO = componentof.STOCKNO
  INNER JOIN STMASTER component ON STMASTER_COMPONENT.COMPONENT_STOCKNO = component.STOCKNO]]></sql>.Value
		End Get
	End Property

	''' <summary>
	''' Count rows in select data for entity
	''' </summary>
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __SQL_Count_All() As String
		Get
			' Wraps the exact select text as a derived table so the count equals the number of
			' rows __SQL_Select_All returns. The two strings must be kept in step.
			Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  componentof.STCODE AS componentof_STCODE,
  STMASTER_COMPONENT.COMPONENT_STOCKNO,
  STMASTER_COMPONENT.STMASTER_COMPONENT_NO,
  STMASTER_COMPONENT.COMPONENTOF_STOCKNO,
  component.STCODE AS component_STCODE
FROM
  STMASTER_COMPONENT
  INNER JOIN STMASTER componentof ON STMASTER_COMPONENT.COMPONENTOF_STOCKNO = componentof.STOCKNO
  INNER JOIN STMASTER component ON STMASTER_COMPONENT.COMPONENT_STOCKNO = component.STOCKNO)]]></sql>.Value
		End Get
	End Property


#End Region

End Class

End Namespace
