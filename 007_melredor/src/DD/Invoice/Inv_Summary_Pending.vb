' Holds one INV_SUMMARY_PENDING row: its own key plus an invoiceno and a creditnoteno, all plain
' integers with no related objects loaded. Each setter passes the value through PropertyModify,
' stores it only when it differs and calls PropertyHasChanged. _FromDictionary and _FromSQLReader
' fill the backing fields directly without notification, and _ToDictionary writes the same three
' columns back out.
Imports System.Runtime.Serialization

Namespace DD.Invoice
<DataContract()> <Serializable()> _
Public Class Inv_Summary_Pending
	Inherits DDbase

	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "INV_SUMMARY_PENDING"
		End Get
	End Property

	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return invsummarypending_no
		End Get
		Set(value As Object)
			' Goes through the invsummarypending_no setter, so key assignments get the same
			' PropertyModify and change handling as ordinary sets.
			invsummarypending_no = value
		End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "invsummarypending_no"
		End Get
	End Property

#Region "Properties"
	Public ReadOnly Property invsummarypending_no_NiceID() As String
		Get
			Return invsummarypending_no.ToString
		End Get
	End Property
    Private _invsummarypending_no As Integer
	<DataMember()> Public Overridable Property invsummarypending_no() As Integer
		Get
			Return _invsummarypending_no
		End Get
		Set(value As Integer)
			Dim ischange As Boolean = False
			' The value returned by PropertyModify is what gets compared and stored; an equal
			' value raises nothing.
			value = PropertyModify("invsummarypending_no", value)
			If _invsummarypending_no <> value Then ischange = True
			If ischange Then

				_invsummarypending_no = value
				PropertyHasChanged("invsummarypending_no")
			End If
		End Set
	End Property

    Private _invoiceno As Integer
	''' <summary>
	''' invoiceno and creditnoteno have no existence check and no zero-to-Nothing rule, unlike the
	''' nullable keys in Inv_Summary_Day, so 0 is stored as 0.
	''' </summary>
	<DataMember()> Public Overridable Property invoiceno() As Integer
		Get
			Return _invoiceno
		End Get
		Set(value As Integer)
			Dim ischange As Boolean = False
			value = PropertyModify("invoiceno", value)
			If _invoiceno <> value Then ischange = True
			If ischange Then

				_invoiceno = value
				PropertyHasChanged("invoiceno")
			End If
		End Set
	End Property

    Private _creditnoteno As Integer
	<DataMember()> Public Overridable Property creditnoteno() As Integer
		Get
			Return _creditnoteno
		End Get
		Set(value As Integer)
			Dim ischange As Boolean = False
			value = PropertyModify("creditnoteno", value)
			If _creditnoteno <> value Then ischange = True
			If ischange Then

				_creditnoteno = value
				PropertyHasChanged("creditnoteno")
			End If
		End Set
	End Property

#End Region

#Region "Database"

	''' <summary>
	''' Three-entry type map used by _SanitizeDictionary to filter incoming dictionaries.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim ret As New Dictionary(Of String, Type)(3)

		ret("invsummarypending_no") = GetType(Integer)
		ret("invoiceno") = GetType(Integer)
		ret("creditnoteno") = GetType(Integer)
		Return ret
	End Function
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function
	''' <summary>
	''' Writes matching keys to the fields without setters or notification. Missing keys leave
	''' fields as they were, DBNull becomes 0, and CType throws on values it cannot convert.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim val As Object = Nothing

		If dict.TryGetValue("invsummarypending_no", val) Then
			If val Is DBNull.Value Then
				_invsummarypending_no = Nothing
			Else
				_invsummarypending_no = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("invoiceno", val) Then
			If val Is DBNull.Value Then
				_invoiceno = Nothing
			Else
				_invoiceno = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("creditnoteno", val) Then
			If val Is DBNull.Value Then
				_creditnoteno = Nothing
			Else
				_creditnoteno = CType(val, Integer)
			End If
		End If

	End Sub
	''' <summary>
	''' Outputs exactly the three stored columns, under the same names _FromDictionary reads.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim ret As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(3)

		ret("invsummarypending_no") = _invsummarypending_no
		ret("invoiceno") = _invoiceno
		ret("creditnoteno") = _creditnoteno
		Return ret
	End Function

	''' <summary>
	''' Reads only the columns listed in colidx, by ordinal. A NULL column becomes 0, since these
	''' fields are not nullable.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("invsummarypending_no", idx) Then
			If reader.IsDBNull(idx) Then
				_invsummarypending_no = Nothing
			Else
				_invsummarypending_no = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("invoiceno", idx) Then
			If reader.IsDBNull(idx) Then
				_invoiceno = Nothing
			Else
				_invoiceno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("creditnoteno", idx) Then
			If reader.IsDBNull(idx) Then
				_creditnoteno = Nothing
			Else
				_creditnoteno = reader.GetInt32(idx)
			End If
		End If
	End Sub
#End Region

End Class

End Namespace
