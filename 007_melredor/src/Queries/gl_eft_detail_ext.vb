' Maps one row of a query that joins EFT batch detail lines to their customer master record into a
' typed object that raises change notices through PropertyHasChanged when its public properties
' are set. Rows arrive either from a dictionary or from an open data reader; both loaders write
' the private fields directly, so loading raises no change events. _ToDictionary exports the six
' fields under the same lowercase keys the loaders read, so an exported dictionary can be loaded
' back. The two SQL properties give the joined SELECT and a row count over that same SELECT.
Imports System.Runtime.Serialization

Namespace Queries
	''' <summary>
	''' One row of a batch detail joined to its customer master record. Like the batch lookup, it
	''' has no source table or primary key.
	''' </summary>
	Public Class gl_eft_detail_ext
		Inherits DDBaseGeneric(Of gl_eft_detail_ext)
		''' <summary>
		''' Backing fields for the six columns. Only the property setters raise events, while the
		''' loaders and _ToDictionary use these fields directly.
		''' </summary>
		Private _eftbatchdetailno As Nullable(Of Integer)
		Private _eftbatchno As Nullable(Of Integer)
		Private _custno As Nullable(Of Integer)
		Private _amount As Decimal
		Private _dbcode As String
		Private _name As String

		<IgnoreDataMember()> Public ReadOnly Property __qhash() As String
			Get
				Return "cfbe6cfd52efd2c021edc62be71a1c3bb1e59271"
			End Get
		End Property

		<IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
			Get
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' The setter discards its value, so assigning a key has no effect and the getter still
		''' returns Nothing.
		''' </summary>
		<IgnoreDataMember()> Public Overrides Property __primarykey As Object
			Get
				Return Nothing
			End Get
			Set(ByVal value As Object)

			End Set
		End Property

		<IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
			Get
				' An empty string rather than Nothing, matching the absence of a key column.
				Return ""
			End Get
		End Property

		<DataMember()> Public Overridable Property eftbatchdetailno() As Nullable(Of Integer)
			Get
				Return _eftbatchdetailno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				' Nothing over Nothing raises no event, while any change between Nothing and a
				' value does. Nullable Equals compares the wrapped values, so setting 5 over 5 is
				' silent and 5 over 6 fires.
				Dim _changed As Boolean = False
				If Not value.HasValue Then
					If _eftbatchdetailno.HasValue Then
						_changed = True
					End If
				ElseIf Not value.Equals(_eftbatchdetailno) Then
					_changed = True
				End If
				If _changed Then
					_eftbatchdetailno = value
					PropertyHasChanged("eftbatchdetailno")
				End If
			End Set
		End Property

		''' <summary>
		''' Same change test as eftbatchdetailno.
		''' </summary>
		<DataMember()> Public Overridable Property eftbatchno() As Nullable(Of Integer)
			Get
				Return _eftbatchno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim _changed As Boolean = False
				If Not value.HasValue Then
					If _eftbatchno.HasValue Then
						_changed = True
					End If
				ElseIf Not value.Equals(_eftbatchno) Then
					_changed = True
				End If
				If _changed Then
					_eftbatchno = value
					PropertyHasChanged("eftbatchno")
				End If
			End Set
		End Property

		''' <summary>
		''' Same change test as eftbatchdetailno.
		''' </summary>
		<DataMember()> Public Overridable Property custno() As Nullable(Of Integer)
			Get
				Return _custno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim _changed As Boolean = False
				If Not value.HasValue Then
					If _custno.HasValue Then
						_changed = True
					End If
				ElseIf Not value.Equals(_custno) Then
					_changed = True
				End If
				If _changed Then
					_custno = value
					PropertyHasChanged("custno")
				End If
			End Set
		End Property

		''' <summary>
		''' Decimal equality ignores scale, so setting 1.00 over 1.0 raises no event.
		''' </summary>
		<DataMember()> Public Overridable Property amount() As Decimal
			Get
				Return _amount
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				' Comparison by value, e.g. 10.50 over 10.5 is equal and raises nothing.
				If (_amount <> value) Then
					_changed = True
				End If
				If _changed Then
					_amount = value
					PropertyHasChanged("amount")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property dbcode() As String
			Get
				Return _dbcode
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				' String Equals is ordinal and case-sensitive, so "ab" over "AB" raises an event.
				' An empty string over Nothing also fires, because "".Equals(Nothing) is False.
				If value Is Nothing Then
					If Not _dbcode Is Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_dbcode) Then
					_changed = True
				End If
				If _changed Then
					_dbcode = value
					PropertyHasChanged("dbcode")
				End If
			End Set
		End Property

		''' <summary>
		''' Same change test as dbcode.
		''' </summary>
		<DataMember()> Public Overridable Property name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				If value Is Nothing Then
					If Not _name Is Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_name) Then
					_changed = True
				End If
				If _changed Then
					_name = value
					PropertyHasChanged("name")
				End If
			End Set
		End Property

		''' <summary>
		''' The six column names and their CLR types, keyed the same way as _ToDictionary and the
		''' loaders. The capacity of 6 matches the entry count.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim _d As New Dictionary(Of String, Type)(6)
			_d("eftbatchdetailno") = GetType(Nullable(Of Integer))
			_d("eftbatchno") = GetType(Nullable(Of Integer))
			_d("custno") = GetType(Nullable(Of Integer))
			_d("amount") = GetType(Decimal)
			_d("dbcode") = GetType(String)
			_d("name") = GetType(String)
			Return _d
		End Function

		''' <summary>
		''' Follows the same rules as the batch row. Fields are set directly without events, absent
		''' keys are skipped, DBNull clears a field, and unconvertible values throw.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			' One holder is reused for every lookup. It is only read inside a successful
			' TryGetValue, so a value left over from an earlier key is never used.
			Dim o As Object = Nothing
			If dict.TryGetValue("eftbatchdetailno", o) Then
				If (o Is DBNull.Value) Then
					_eftbatchdetailno = Nothing
				Else
					' Assigning from Object uses a late-bound conversion, so a Long 7 becomes 7,
					' but a value outside the Integer range fails.
					_eftbatchdetailno = o
				End If
			End If
			If dict.TryGetValue("eftbatchno", o) Then
				If (o Is DBNull.Value) Then
					_eftbatchno = Nothing
				Else
					_eftbatchno = o
				End If
			End If
			If dict.TryGetValue("custno", o) Then
				If (o Is DBNull.Value) Then
					_custno = Nothing
				Else
					_custno = o
				End If
			End If
			If dict.TryGetValue("amount", o) Then
				If (o Is DBNull.Value) Then
					' Nothing for a Decimal is 0, so DBNull sets the amount to 0.
					_amount = Nothing
				Else
					' Numeric values and numeric strings convert to Decimal, e.g. the string
					' "12.5" gives 12.5.
					_amount = o
				End If
			End If
			If dict.TryGetValue("dbcode", o) Then
				If (o Is DBNull.Value) Then
					_dbcode = Nothing
				Else
					' Conversion to String turns a number such as 42 into "42" instead of failing.
					_dbcode = o
				End If
			End If
			If dict.TryGetValue("name", o) Then
				If (o Is DBNull.Value) Then
					_name = Nothing
				Else
					_name = o
				End If
			End If
		End Sub

		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim _d As New Dictionary(Of String, Object)(6)
			' Nullables are boxed, so an empty field is stored as Nothing and a set one as an
			' Integer. Every key is always present.
			_d("eftbatchdetailno") = _eftbatchdetailno
			_d("eftbatchno") = _eftbatchno
			_d("custno") = _custno
			' The amount is never Nothing here, so a value loaded from DBNull is exported as 0.
			_d("amount") = _amount
			_d("dbcode") = _dbcode
			_d("name") = _name
			Return _d
		End Function

		''' <summary>
		''' Columns missing from colidx are skipped. A null AMOUNT becomes 0, indistinguishable from
		''' a zero payment.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
			' The ordinal holder is reused, and only columns found in colidx are read.
			Dim i As Integer = 0
			If colidx.TryGetValue("eftbatchdetailno", i) Then
				If reader.IsDBNull(i) Then
					_eftbatchdetailno = Nothing
				Else
					' Typed getters read the value without conversion, so the column must hold a
					' value the provider can return as Int32.
					_eftbatchdetailno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("eftbatchno", i) Then
				If reader.IsDBNull(i) Then
					_eftbatchno = Nothing
				Else
					_eftbatchno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("custno", i) Then
				If reader.IsDBNull(i) Then
					_custno = Nothing
				Else
					_custno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("amount", i) Then
				If reader.IsDBNull(i) Then
					_amount = Nothing
				Else
					' A null AMOUNT takes the branch above and becomes the Decimal default of 0.
					_amount = reader.GetDecimal(i)
				End If
			End If
			If colidx.TryGetValue("dbcode", i) Then
				If reader.IsDBNull(i) Then
					_dbcode = Nothing
				Else
					' DBCODE and NAME come from the joined DBMASTER row.
					_dbcode = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("name", i) Then
				If reader.IsDBNull(i) Then
					_name = Nothing
				Else
					_name = reader.GetString(i)
				End If
			End If
		End Sub

		''' <summary>
		''' There is no WHERE or ORDER BY, so this returns the joined lines of every batch in
		''' whatever order the database chooses.
		''' </summary>
		<IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All As String
			Get
				' The INNER JOIN drops detail lines whose CUSTNO has no DBMASTER row. Summing this
				' list can therefore fall short of the detail table's total.
				Return <sql><![CDATA[SELECT
  GL_EFT_BATCH_DETAIL.EFTBATCHDETAILNO,
  GL_EFT_BATCH_DETAIL.EFTBATCHNO,
  GL_EFT_BATCH_DETAIL.CUSTNO,
  GL_EFT_BATCH_DETAIL.AMOUNT,
  DBMASTER.DBCODE,
  DBMASTER.NAME
FROM
  GL_EFT_BATCH_DETAIL
  INNER JOIN DBMASTER ON GL_EFT_BATCH_DETAIL.CUSTNO = DBMASTER.CUSTNO]]></sql>.Value
			End Get
		End Property

		''' <summary>
		''' The count wraps the full SELECT as a derived table, so it counts only the detail lines
		''' that survive the join.
		''' </summary>
		<IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All As String
			Get
				' Uses the same SELECT as __SQL_Select_All so the count matches. Keep both in
				' step.
				Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  GL_EFT_BATCH_DETAIL.EFTBATCHDETAILNO,
  GL_EFT_BATCH_DETAIL.EFTBATCHNO,
  GL_EFT_BATCH_DETAIL.CUSTNO,
  GL_EFT_BATCH_DETAIL.AMOUNT,
  DBMASTER.DBCODE,
  DBMASTER.NAME
FROM
  GL_EFT_BATCH_DETAIL
  INNER JOIN DBMASTER ON GL_EFT_BATCH_DETAIL.CUSTNO = DBMASTER.CUSTNO)]]></sql>.Value
			End Get
		End Property

	End Class


End Namespace
