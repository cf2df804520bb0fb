' Holds one row of a read-only document image query: the image's own columns, the key of each
' record that links to it, and a few computed or constant columns. The SQL properties give the
' select text and a count of the same rows. Rows are loaded into the private backing fields either
' by _FromSQLReader, through a map from column name to ordinal, or by _FromDictionary, keyed by
' the same 32 lower-case names that _ToDictionary writes out and _Fields lists. Loaders write the
' fields directly and raise no change notice. The public setters compare the old and new values
' and call PropertyHasChanged only when the value really changes. The class reports no table name
' and no usable primary key.
Imports System.Runtime.Serialization

Namespace Queries

''' <summary>
''' The generic argument is this class itself, so base members typed on the row type work with
''' document_image. All row state lives in the private backing fields that follow each property.
''' </summary>
Public Class document_image
    Inherits DDBaseGeneric(Of document_image)

	''' <summary>
	''' Returns a fixed string on every call. It is marked IgnoreDataMember, so it is not written
	''' out with the serialized row. Unlike the members below, it is not an override.
	''' </summary>
	<IgnoreDataMember>
	Public ReadOnly Property __qhash As String
		Get
			Return "9cde67ed1939167531e5cf0b68bde8401214f4f6"
		End Get
	End Property

	''' <summary>
	''' Returns Nothing because the data comes from a query that joins many tables, not from one
	''' table. Callers that read this must cope with a missing table name.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' The getter always returns Nothing and the setter discards its value, so assigning a key to a
	''' row has no effect and reading it back still gives Nothing.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return Nothing
		End Get
		Set(ByVal value As Object)
		End Set
	End Property

	''' <summary>
	''' The primary key column name is an empty string, which matches the absent primary key above.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

	#Region " Fields "
	''' <summary>
	''' Every String property below follows this pattern. The setter works out whether the value
	''' really changes, and only then stores it and notifies. Equals is an ordinal, case-sensitive
	''' comparison: replacing "abc" with "ABC" notifies, while assigning "abc" again does not.
	''' </summary>
	<DataMember>
	Public Overridable Property name As String
		Get
			Return _name
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			' Nothing is handled before Equals is called, because calling Equals on a Nothing
			' reference would throw. Assigning Nothing over Nothing is no change; assigning
			' Nothing over a value is a change.
			If Value Is Nothing Then
				If _name IsNot Nothing Then
					changed = True
				End If
			Else
				If Not Value.Equals(_name) Then
					changed = True
				End If
			End If

			' The field is assigned before PropertyHasChanged runs, so any handler that reads the
			' property during the notice already sees the new value.
			If changed Then
				_name = Value
				PropertyHasChanged("name")
			End If
		End Set
	End Property
	''' <summary>
	''' Backing field, written directly by the three loaders so that loading a row raises no change
	''' notices.
	''' </summary>
	Private _name As String
	<DataMember>
	Public Overridable Property description As String
		Get
			Return _description
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If _description IsNot Nothing Then
					changed = True
				End If
			Else
				If Not Value.Equals(_description) Then
					changed = True
				End If
			End If

			If changed Then
				_description = Value
				PropertyHasChanged("description")
			End If
		End Set
	End Property
	Private _description As String
	''' <summary>
	''' Every Nullable(Of Integer) and Nullable(Of Date) property below uses this pattern. An empty
	''' value counts as changed only if the stored value has a value; otherwise the two values are
	''' compared with Equals.
	''' </summary>
	<DataMember>
	Public Overridable Property docimgno As System.Nullable(Of Integer)
		Get
			Return _docimgno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _docimgno.HasValue Then
					changed = True
				End If
			Else
				' The stored value is boxed before the comparison. Boxing an empty nullable gives
				' Nothing, so a new value of 5 over an empty field compares false and counts as a
				' change, while 5 over a stored 5 compares true and is skipped.
				If Not Value.Equals(CType(_docimgno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_docimgno = Value
				PropertyHasChanged("docimgno")
			End If
		End Set
	End Property
	''' <summary>
	''' Document image number taken from C_DOCUMENT_IMAGE.DOCIMGNO, the column every link table in
	''' the query joins on.
	''' </summary>
	Private _docimgno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property tag As String
		Get
			Return _tag
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If _tag IsNot Nothing Then
					changed = True
				End If
			Else
				If Not Value.Equals(_tag) Then
					changed = True
				End If
			End If

			If changed Then
				_tag = Value
				PropertyHasChanged("tag")
			End If
		End Set
	End Property
	Private _tag As String
	''' <summary>
	''' Filled from the quoted "TYPE" column, which the query renames to doctype.
	''' </summary>
	<DataMember>
	Public Overridable Property doctype As String
		Get
			Return _doctype
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If _doctype IsNot Nothing Then
					changed = True
				End If
			Else
				If Not Value.Equals(_doctype) Then
					changed = True
				End If
			End If

			If changed Then
				_doctype = Value
				PropertyHasChanged("doctype")
			End If
		End Set
	End Property
	Private _doctype As String
	<DataMember>
	Public Overridable Property orderer As System.Nullable(Of Integer)
		Get
			Return _orderer
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _orderer.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_orderer, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_orderer = Value
				PropertyHasChanged("orderer")
			End If
		End Set
	End Property
	Private _orderer As System.Nullable(Of Integer)
	''' <summary>
	''' Decimal has no empty state, so no null branch is needed. When loaded from a row, this holds
	''' the image size in units of 1024 bytes, as computed by the query.
	''' </summary>
	<DataMember>
	Public Overridable Property doc_size As Decimal
		Get
			Return _doc_size
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			' Decimal.Compare ignores scale, so assigning 1.00 over 1.0 is not a change and raises
			' no notice. Assigning 1.5 over 1.0 is a change.
			If Decimal.Compare(_doc_size, Value) <> 0 Then
				changed = True
			End If

			If changed Then
				_doc_size = Value
				PropertyHasChanged("doc_size")
			End If
		End Set
	End Property
	Private _doc_size As Decimal
	<DataMember>
	Public Overridable Property stockno As System.Nullable(Of Integer)
		Get
			Return _stockno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _stockno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_stockno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_stockno = Value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property
	Private _stockno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property grvno As System.Nullable(Of Integer)
		Get
			Return _grvno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _grvno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_grvno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_grvno = Value
				PropertyHasChanged("grvno")
			End If
		End Set
	End Property
	Private _grvno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property auditno As System.Nullable(Of Integer)
		Get
			Return _auditno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _auditno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_auditno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_auditno = Value
				PropertyHasChanged("auditno")
			End If
		End Set
	End Property
	Private _auditno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property gldetailno As System.Nullable(Of Integer)
		Get
			Return _gldetailno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _gldetailno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_gldetailno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_gldetailno = Value
				PropertyHasChanged("gldetailno")
			End If
		End Set
	End Property
	Private _gldetailno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property ajno As System.Nullable(Of Integer)
		Get
			Return _ajno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _ajno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_ajno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_ajno = Value
				PropertyHasChanged("ajno")
			End If
		End Set
	End Property
	Private _ajno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property cjno As System.Nullable(Of Integer)
		Get
			Return _cjno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _cjno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_cjno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_cjno = Value
				PropertyHasChanged("cjno")
			End If
		End Set
	End Property
	Private _cjno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property custno As System.Nullable(Of Integer)
		Get
			Return _custno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _custno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_custno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_custno = Value
				PropertyHasChanged("custno")
			End If
		End Set
	End Property
	Private _custno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property importantnumberno As System.Nullable(Of Integer)
		Get
			Return _importantnumberno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _importantnumberno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_importantnumberno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_importantnumberno = Value
				PropertyHasChanged("importantnumberno")
			End If
		End Set
	End Property
	Private _importantnumberno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property unassociatedimg As System.Nullable(Of Integer)
		Get
			Return _unassociatedimg
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _unassociatedimg.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_unassociatedimg, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_unassociatedimg = Value
				PropertyHasChanged("unassociatedimg")
			End If
		End Set
	End Property
	Private _unassociatedimg As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property serviceitemno As System.Nullable(Of Integer)
		Get
			Return _serviceitemno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _serviceitemno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_serviceitemno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_serviceitemno = Value
				PropertyHasChanged("serviceitemno")
			End If
		End Set
	End Property
	Private _serviceitemno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property jobcardno As System.Nullable(Of Integer)
		Get
			Return _jobcardno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _jobcardno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_jobcardno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_jobcardno = Value
				PropertyHasChanged("jobcardno")
			End If
		End Set
	End Property
	Private _jobcardno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property quoteno As System.Nullable(Of Integer)
		Get
			Return _quoteno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _quoteno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_quoteno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_quoteno = Value
				PropertyHasChanged("quoteno")
			End If
		End Set
	End Property
	Private _quoteno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property salesorderno As System.Nullable(Of Integer)
		Get
			Return _salesorderno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _salesorderno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_salesorderno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_salesorderno = Value
				PropertyHasChanged("salesorderno")
			End If
		End Set
	End Property
	Private _salesorderno As System.Nullable(Of Integer)
	<DataMember>
	Public Overridable Property employeeno As System.Nullable(Of Integer)
		Get
			Return _employeeno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _employeeno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_employeeno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_employeeno = Value
				PropertyHasChanged("employeeno")
			End If
		End Set
	End Property
	Private _employeeno As System.Nullable(Of Integer)
	''' <summary>
	''' Computed by the query: true when at least one of the sixteen link keys it coalesces is not
	''' null, false when none of them is.
	''' </summary>
	<DataMember>
	Public Overridable Property in_use As Boolean
		Get
			Return _in_use
		End Get
		Set(ByVal Value As Boolean)
			Dim changed As Boolean = False
			' Value types such as Boolean and Integer are compared with <> directly, because they
			' cannot be Nothing.
			If _in_use <> Value Then
				changed = True
			End If

			If changed Then
				_in_use = Value
				PropertyHasChanged("in_use")
			End If
		End Set
	End Property
	Private _in_use As Boolean
	''' <summary>
	''' The query always supplies 0 for this column, so a freshly loaded row starts unselected. Any
	''' other value comes from code that assigns the property.
	''' </summary>
	<DataMember>
	Public Overridable Property selected As Boolean
		Get
			Return _selected
		End Get
		Set(ByVal Value As Boolean)
			Dim changed As Boolean = False
			If _selected <> Value Then
				changed = True
			End If

			If changed Then
				_selected = Value
				PropertyHasChanged("selected")
			End If
		End Set
	End Property
	Private _selected As Boolean
	''' <summary>
	''' The query supplies a constant for this column, so any other value comes from code that
	''' assigns the property.
	''' </summary>
	<DataMember>
	Public Overridable Property fingerprint As String
		Get
			Return _fingerprint
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If _fingerprint IsNot Nothing Then
					changed = True
				End If
			Else
				If Not Value.Equals(_fingerprint) Then
					changed = True
				End If
			End If

			If changed Then
				_fingerprint = Value
				PropertyHasChanged("fingerprint")
			End If
		End Set
	End Property
	Private _fingerprint As String
	''' <summary>
	''' The query always supplies 0 here. A different count only appears when code assigns one.
	''' </summary>
	<DataMember>
	Public Overridable Property dupcount As Integer
		Get
			Return _dupcount
		End Get
		Set(ByVal Value As Integer)
			Dim changed As Boolean = False
			If _dupcount <> Value Then
				changed = True
			End If

			If changed Then
				_dupcount = Value
				PropertyHasChanged("dupcount")
			End If
		End Set
	End Property
	Private _dupcount As Integer
	''' <summary>
	''' Taken from STMASTER.DESCRIPTION1 through the stock image link. It is Nothing when the image
	''' has no stock link or the stock row does not exist.
	''' </summary>
	<DataMember>
	Public Overridable Property stock_description As String
		Get
			Return _stock_description
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If _stock_description IsNot Nothing Then
					changed = True
				End If
			Else
				If Not Value.Equals(_stock_description) Then
					changed = True
				End If
			End If

			If changed Then
				_stock_description = Value
				PropertyHasChanged("stock_description")
			End If
		End Set
	End Property
	Private _stock_description As String
	<DataMember>
	Public Overridable Property rtsno As System.Nullable(Of Integer)
		Get
			Return _rtsno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _rtsno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_rtsno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_rtsno = Value
				PropertyHasChanged("rtsno")
			End If
		End Set
	End Property
	Private _rtsno As System.Nullable(Of Integer)
	''' <summary>
	''' Filled from STGROUPS_IMAGE.GROUPNO, which the query renames to stockgroupno.
	''' </summary>
	<DataMember>
	Public Overridable Property stockgroupno As System.Nullable(Of Integer)
		Get
			Return _stockgroupno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _stockgroupno.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_stockgroupno, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_stockgroupno = Value
				PropertyHasChanged("stockgroupno")
			End If
		End Set
	End Property
	Private _stockgroupno As System.Nullable(Of Integer)
	''' <summary>
	''' Like dupcount, the query supplies 0 here, so a non-zero value only comes from code that
	''' assigns it.
	''' </summary>
	<DataMember>
	Public Overridable Property stockimgcount As Integer
		Get
			Return _stockimgcount
		End Get
		Set(ByVal Value As Integer)
			Dim changed As Boolean = False
			If _stockimgcount <> Value Then
				changed = True
			End If

			If changed Then
				_stockimgcount = Value
				PropertyHasChanged("stockimgcount")
			End If
		End Set
	End Property
	Private _stockimgcount As Integer
	''' <summary>
	''' Reached through GL_IMAGE.GLDETAILNO joined to GLDETAIL.DETAILNO. It is empty when the image
	''' has no GL link.
	''' </summary>
	<DataMember>
	Public Overridable Property gldate As System.Nullable(Of Date)
		Get
			Return _gldate
		End Get
		Set(ByVal Value As System.Nullable(Of Date))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _gldate.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_gldate, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_gldate = Value
				PropertyHasChanged("gldate")
			End If
		End Set
	End Property
	Private _gldate As System.Nullable(Of Date)
	''' <summary>
	''' Arrival date of the goods receiving record linked through ST_GOODS_RECEIVING_IMAGE. It is
	''' empty when there is no such link.
	''' </summary>
	<DataMember>
	Public Overridable Property grn_arrived_date As System.Nullable(Of Date)
		Get
			Return _grn_arrived_date
		End Get
		Set(ByVal Value As System.Nullable(Of Date))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _grn_arrived_date.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_grn_arrived_date, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_grn_arrived_date = Value
				PropertyHasChanged("grn_arrived_date")
			End If
		End Set
	End Property
	Private _grn_arrived_date As System.Nullable(Of Date)
	''' <summary>
	''' The query's coalesce of the GL date and the arrival date. When the GL date is null but an
	''' arrival date exists, datum takes the arrival date; when both are null, it is empty.
	''' </summary>
	<DataMember>
	Public Overridable Property datum As System.Nullable(Of Date)
		Get
			Return _datum
		End Get
		Set(ByVal Value As System.Nullable(Of Date))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If _datum.HasValue Then
					changed = True
				End If
			Else
				If Not Value.Equals(CType(_datum, Object)) Then
					changed = True
				End If
			End If

			If changed Then
				_datum = Value
				PropertyHasChanged("datum")
			End If
		End Set
	End Property
	Private _datum As System.Nullable(Of Date)
 	#End Region 'Fields
  
  	#Region " Helper Methods "
 	''' <summary>
    ''' add some type info
    ''' </summary>
    ''' <returns></returns>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The initial capacity of 32 equals the number of entries added. Each type matches the
        ' declared type of the property with the same name, and the keys are the same names used
        ' by the dictionary and reader loaders.
        Dim fields As New Dictionary(Of String, Type)(32)
        fields("name") = GetType(String)
		fields("description") = GetType(String)
		fields("docimgno") = GetType(System.Nullable(Of Integer))
		fields("tag") = GetType(String)
		fields("doctype") = GetType(String)
		fields("orderer") = GetType(System.Nullable(Of Integer))
		fields("doc_size") = GetType(Decimal)
		fields("stockno") = GetType(System.Nullable(Of Integer))
		fields("grvno") = GetType(System.Nullable(Of Integer))
		fields("auditno") = GetType(System.Nullable(Of Integer))
		fields("gldetailno") = GetType(System.Nullable(Of Integer))
		fields("ajno") = GetType(System.Nullable(Of Integer))
		fields("cjno") = GetType(System.Nullable(Of Integer))
		fields("custno") = GetType(System.Nullable(Of Integer))
		fields("importantnumberno") = GetType(System.Nullable(Of Integer))
		fields("unassociatedimg") = GetType(System.Nullable(Of Integer))
		fields("serviceitemno") = GetType(System.Nullable(Of Integer))
		fields("jobcardno") = GetType(System.Nullable(Of Integer))
		fields("quoteno") = GetType(System.Nullable(Of Integer))
		fields("salesorderno") = GetType(System.Nullable(Of Integer))
		fields("employeeno") = GetType(System.Nullable(Of Integer))
		fields("in_use") = GetType(Boolean)
		fields("selected") = GetType(Boolean)
		fields("fingerprint") = GetType(String)
		fields("dupcount") = GetType(Integer)
		fields("stock_description") = GetType(String)
		fields("rtsno") = GetType(System.Nullable(Of Integer))
		fields("stockgroupno") = GetType(System.Nullable(Of Integer))
		fields("stockimgcount") = GetType(Integer)
		fields("gldate") = GetType(System.Nullable(Of Date))
		fields("grn_arrived_date") = GetType(System.Nullable(Of Date))
		fields("datum") = GetType(System.Nullable(Of Date))
		Return fields
    End Function
   
     ''' <summary>
     ''' Copies values from a name-keyed dictionary into the backing fields, bypassing the setters,
     ''' so no change notices are raised. A missing key leaves that field unchanged. DBNull.Value
     ''' resets the field: reference types and nullables become Nothing, Boolean fields become
     ''' False, and Integer fields become 0.
     ''' </summary>
     Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' One holder is reused for every lookup. Each TryGetValue overwrites it, so no value
        ' carries over from one key to the next.
        Dim val As Object = Nothing
        If dict.TryGetValue("name", val) Then
			' DBNull.Value is a single shared instance, so a reference test with Is is enough to
			' find database nulls.
			If val Is DBNull.Value Then
				_name = Nothing
			Else
				_name = CType(val, String)
			End If
        End If
        If dict.TryGetValue("description", val) Then
			If val Is DBNull.Value Then
				_description = Nothing
			Else
				_description = CType(val, String)
			End If
        End If
        If dict.TryGetValue("docimgno", val) Then
			If val Is DBNull.Value Then
				_docimgno = Nothing
			Else
				_docimgno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("tag", val) Then
			If val Is DBNull.Value Then
				_tag = Nothing
			Else
				_tag = CType(val, String)
			End If
        End If
        If dict.TryGetValue("doctype", val) Then
			If val Is DBNull.Value Then
				_doctype = Nothing
			Else
				_doctype = CType(val, String)
			End If
        End If
        If dict.TryGetValue("orderer", val) Then
			If val Is DBNull.Value Then
				_orderer = Nothing
			Else
				_orderer = CType(val, System.Nullable(Of Integer))
			End If
        End If
        ' For a Decimal, Nothing means the default value, so a DBNull size loads as 0.
        If dict.TryGetValue("doc_size", val) Then
			If val Is DBNull.Value Then
				_doc_size = Nothing
			Else
				_doc_size = CType(val, Decimal)
			End If
        End If
        If dict.TryGetValue("stockno", val) Then
			If val Is DBNull.Value Then
				_stockno = Nothing
			Else
				_stockno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("grvno", val) Then
			If val Is DBNull.Value Then
				_grvno = Nothing
			Else
				_grvno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("auditno", val) Then
			If val Is DBNull.Value Then
				_auditno = Nothing
			Else
				_auditno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("gldetailno", val) Then
			If val Is DBNull.Value Then
				_gldetailno = Nothing
			Else
				_gldetailno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("ajno", val) Then
			If val Is DBNull.Value Then
				_ajno = Nothing
			Else
				_ajno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("cjno", val) Then
			If val Is DBNull.Value Then
				_cjno = Nothing
			Else
				_cjno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("custno", val) Then
			If val Is DBNull.Value Then
				_custno = Nothing
			Else
				_custno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("importantnumberno", val) Then
			If val Is DBNull.Value Then
				_importantnumberno = Nothing
			Else
				_importantnumberno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("unassociatedimg", val) Then
			If val Is DBNull.Value Then
				_unassociatedimg = Nothing
			Else
				_unassociatedimg = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("serviceitemno", val) Then
			If val Is DBNull.Value Then
				_serviceitemno = Nothing
			Else
				_serviceitemno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("jobcardno", val) Then
			If val Is DBNull.Value Then
				_jobcardno = Nothing
			Else
				_jobcardno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("quoteno", val) Then
			If val Is DBNull.Value Then
				_quoteno = Nothing
			Else
				_quoteno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("salesorderno", val) Then
			If val Is DBNull.Value Then
				_salesorderno = Nothing
			Else
				_salesorderno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("employeeno", val) Then
			If val Is DBNull.Value Then
				_employeeno = Nothing
			Else
				_employeeno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        ' DBNull loads as False here, the same default that _FromSQLReader uses for this column.
        If dict.TryGetValue("in_use", val) Then
			If val Is DBNull.Value Then
				_in_use = False
			Else
				_in_use = CType(val, Boolean)
			End If
        End If
        If dict.TryGetValue("selected", val) Then
			If val Is DBNull.Value Then
				_selected = False
			Else
				_selected = CType(val, Boolean)
			End If
        End If
        If dict.TryGetValue("fingerprint", val) Then
			If val Is DBNull.Value Then
				_fingerprint = Nothing
			Else
				_fingerprint = CType(val, String)
			End If
        End If
        ' DBNull loads as 0 here, because an Integer field has no empty state.
        If dict.TryGetValue("dupcount", val) Then
			If val Is DBNull.Value Then
				_dupcount = 0
			Else
				_dupcount = CType(val, Integer)
			End If
        End If
        If dict.TryGetValue("stock_description", val) Then
			If val Is DBNull.Value Then
				_stock_description = Nothing
			Else
				_stock_description = CType(val, String)
			End If
        End If
        If dict.TryGetValue("rtsno", val) Then
			If val Is DBNull.Value Then
				_rtsno = Nothing
			Else
				_rtsno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("stockgroupno", val) Then
			If val Is DBNull.Value Then
				_stockgroupno = Nothing
			Else
				_stockgroupno = CType(val, System.Nullable(Of Integer))
			End If
        End If
        If dict.TryGetValue("stockimgcount", val) Then
			If val Is DBNull.Value Then
				_stockimgcount = 0
			Else
				_stockimgcount = CType(val, Integer)
			End If
        End If
        If dict.TryGetValue("gldate", val) Then
			If val Is DBNull.Value Then
				_gldate = Nothing
			Else
				_gldate = CType(val, System.Nullable(Of Date))
			End If
        End If
        If dict.TryGetValue("grn_arrived_date", val) Then
			If val Is DBNull.Value Then
				_grn_arrived_date = Nothing
			Else
				_grn_arrived_date = CType(val, System.Nullable(Of Date))
			End If
        End If
        If dict.TryGetValue("datum", val) Then
			If val Is DBNull.Value Then
				_datum = Nothing
			Else
				_datum = CType(val, System.Nullable(Of Date))
			End If
        End If
     End Sub
   
     ''' <summary>
     ''' Writes all 32 fields under the same names that _FromDictionary reads. An empty nullable is
     ''' boxed as Nothing rather than DBNull.Value, so on a round trip it passes through the cast
     ''' branch of _FromDictionary and still comes back empty.
     ''' </summary>
     Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The initial capacity matches the 32 entries written below.
        Dim dict As New Dictionary(Of String, Object)(32)
        dict("name") = _name
		dict("description") = _description
		dict("docimgno") = _docimgno
		dict("tag") = _tag
		dict("doctype") = _doctype
		dict("orderer") = _orderer
		dict("doc_size") = _doc_size
		dict("stockno") = _stockno
		dict("grvno") = _grvno
		dict("auditno") = _auditno
		dict("gldetailno") = _gldetailno
		dict("ajno") = _ajno
		dict("cjno") = _cjno
		dict("custno") = _custno
		dict("importantnumberno") = _importantnumberno
		dict("unassociatedimg") = _unassociatedimg
		dict("serviceitemno") = _serviceitemno
		dict("jobcardno") = _jobcardno
		dict("quoteno") = _quoteno
		dict("salesorderno") = _salesorderno
		dict("employeeno") = _employeeno
		dict("in_use") = _in_use
		dict("selected") = _selected
		dict("fingerprint") = _fingerprint
		dict("dupcount") = _dupcount
		dict("stock_description") = _stock_description
		dict("rtsno") = _rtsno
		dict("stockgroupno") = _stockgroupno
		dict("stockimgcount") = _stockimgcount
		dict("gldate") = _gldate
		dict("grn_arrived_date") = _grn_arrived_date
		dict("datum") = _datum
        Return dict
     End Function

     ''' <summary>
     ''' Fills the fields from the reader's current row. colidx maps each column name to its
     ''' ordinal, and a name that is absent leaves its field unchanged. IsDBNull is checked before
     ''' each typed getter, because those getters cannot return a null. As with _FromDictionary, the
     ''' fields are written directly and no notices are raised.
     ''' </summary>
     Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' One ordinal holder is reused for every lookup, and each TryGetValue overwrites it.
        Dim idx As Integer = 0
        If colidx.TryGetValue("name", idx) Then
			If reader.IsDBNull(idx) Then
				_name = Nothing
			Else
				_name = reader.GetString(idx)
			End If
        End If
        If colidx.TryGetValue("description", idx) Then
			If reader.IsDBNull(idx) Then
				_description = Nothing
			Else
				_description = reader.GetString(idx)
			End If
        End If
        If colidx.TryGetValue("docimgno", idx) Then
			If reader.IsDBNull(idx) Then
				_docimgno = Nothing
			Else
				' GetInt32 returns a plain Integer, which widens into the nullable field. A column
				' holding 42 becomes a nullable that has the value 42.
				_docimgno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("tag", idx) Then
			If reader.IsDBNull(idx) Then
				_tag = Nothing
			Else
				_tag = reader.GetString(idx)
			End If
        End If
        If colidx.TryGetValue("doctype", idx) Then
			If reader.IsDBNull(idx) Then
				_doctype = Nothing
			Else
				_doctype = reader.GetString(idx)
			End If
        End If
        If colidx.TryGetValue("orderer", idx) Then
			If reader.IsDBNull(idx) Then
				_orderer = Nothing
			Else
				_orderer = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("doc_size", idx) Then
			If reader.IsDBNull(idx) Then
				_doc_size = Nothing
			Else
				' The query produces this column by dividing a byte count by 1024.0, so 1536 bytes
				' reads as 1.5.
				_doc_size = reader.GetDecimal(idx)
			End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
			If reader.IsDBNull(idx) Then
				_stockno = Nothing
			Else
				_stockno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("grvno", idx) Then
			If reader.IsDBNull(idx) Then
				_grvno = Nothing
			Else
				_grvno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("auditno", idx) Then
			If reader.IsDBNull(idx) Then
				_auditno = Nothing
			Else
				_auditno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("gldetailno", idx) Then
			If reader.IsDBNull(idx) Then
				_gldetailno = Nothing
			Else
				_gldetailno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("ajno", idx) Then
			If reader.IsDBNull(idx) Then
				_ajno = Nothing
			Else
				_ajno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("cjno", idx) Then
			If reader.IsDBNull(idx) Then
				_cjno = Nothing
			Else
				_cjno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("custno", idx) Then
			If reader.IsDBNull(idx) Then
				_custno = Nothing
			Else
				_custno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("importantnumberno", idx) Then
			If reader.IsDBNull(idx) Then
				_importantnumberno = Nothing
			Else
				_importantnumberno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("unassociatedimg", idx) Then
			If reader.IsDBNull(idx) Then
				_unassociatedimg = Nothing
			Else
				_unassociatedimg = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("serviceitemno", idx) Then
			If reader.IsDBNull(idx) Then
				_serviceitemno = Nothing
			Else
				_serviceitemno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("jobcardno", idx) Then
			If reader.IsDBNull(idx) Then
				_jobcardno = Nothing
			Else
				_jobcardno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("quoteno", idx) Then
			If reader.IsDBNull(idx) Then
				_quoteno = Nothing
			Else
				_quoteno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("salesorderno", idx) Then
			If reader.IsDBNull(idx) Then
				_salesorderno = Nothing
			Else
				_salesorderno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("employeeno", idx) Then
			If reader.IsDBNull(idx) Then
				_employeeno = Nothing
			Else
				_employeeno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("in_use", idx) Then
			If reader.IsDBNull(idx) Then
				_in_use = False
			Else
				_in_use = reader.GetBoolean(idx)
			End If
        End If
        If colidx.TryGetValue("selected", idx) Then
			If reader.IsDBNull(idx) Then
				_selected = False
			Else
				_selected = reader.GetBoolean(idx)
			End If
        End If
        If colidx.TryGetValue("fingerprint", idx) Then
			If reader.IsDBNull(idx) Then
				_fingerprint = Nothing
			Else
				_fingerprint = reader.GetString(idx)
			End If
        End If
        If colidx.TryGetValue("dupcount", idx) Then
			If reader.IsDBNull(idx) Then
				' Nothing assigned to an Integer field gives 0, so a null count loads as 0, the
				' same as the dictionary path.
				_dupcount = Nothing
			Else
				_dupcount = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("stock_description", idx) Then
			If reader.IsDBNull(idx) Then
				_stock_description = Nothing
			Else
				_stock_description = reader.GetString(idx)
			End If
        End If
        If colidx.TryGetValue("rtsno", idx) Then
			If reader.IsDBNull(idx) Then
				_rtsno = Nothing
			Else
				_rtsno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("stockgroupno", idx) Then
			If reader.IsDBNull(idx) Then
				_stockgroupno = Nothing
			Else
				_stockgroupno = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("stockimgcount", idx) Then
			If reader.IsDBNull(idx) Then
				' Same as dupcount: a null loads as 0.
				_stockimgcount = Nothing
			Else
				_stockimgcount = reader.GetInt32(idx)
			End If
        End If
        If colidx.TryGetValue("gldate", idx) Then
			If reader.IsDBNull(idx) Then
				_gldate = Nothing
			Else
				' GetDateTime returns a Date, which widens into the nullable field.
				_gldate = reader.GetDateTime(idx)
			End If
        End If
        If colidx.TryGetValue("grn_arrived_date", idx) Then
			If reader.IsDBNull(idx) Then
				_grn_arrived_date = Nothing
			Else
				_grn_arrived_date = reader.GetDateTime(idx)
			End If
        End If
        If colidx.TryGetValue("datum", idx) Then
			If reader.IsDBNull(idx) Then
				_datum = Nothing
			Else
				_datum = reader.GetDateTime(idx)
			End If
        End If
     End Sub
  #End Region 'Helper Methods

   #Region "SQL"
     ''' <summary>
     ''' Select text for the whole result set. One pass over C_DOCUMENT_IMAGE LEFT JOINs every link
     ''' table on DOCIMGNO, so an image with no links still appears with its link keys null. An
     ''' image with two rows in one link table appears once for each of those rows. The column
     ''' aliases are what _FromSQLReader looks up through colidx.
     ''' </summary>
     <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The XML literal's CDATA .Value returns the SQL verbatim, with its quotes and line
            ' breaks, and no escaping is needed. doc_size is the byte length of BITS divided by
            ' 1024.0, so 2048 bytes gives 2.0. in_use is 1 when any of the sixteen coalesced link
            ' keys is not null: an image linked only through EMP_IMAGE still gets 1, and an
            ' unlinked image gets 0. Rows come back largest BITS first.
            Return <sql><![CDATA[SELECT
  C_DOCUMENT_IMAGE.NAME,
  C_DOCUMENT_IMAGE.DESCRIPTION,
  C_DOCUMENT_IMAGE.DOCIMGNO,      
  C_DOCUMENT_IMAGE.TAG,        
  C_DOCUMENT_IMAGE."TYPE" as doctype,
  C_DOCUMENT_IMAGE.ORDERER,
  (Octet_Length(C_DOCUMENT_IMAGE.BITS) / 1024.0) AS doc_size,
  STOCK_IMAGE.STOCKNO,
  ST_GOODS_RECEIVING_IMAGE.GRVNO,
  GL_IMAGE.AUDITNO,
  GL_IMAGE.GLDETAILNO,
  GL_IMAGE.AJNO,
  GL_IMAGE.CJNO,
  DB_IMAGE.CUSTNO,
  C_IMPORTANTNUMBERS_IMAGES.IMPORTANTNUMBERNO,
  C_DOCUMENT_IMAGE_UNASSOCIATED.UNASSOCIATEDIMG,
  DB_SERVICEITEM_IMAGE.SERVICEITEMNO,
  JOBCARD_IMAGE.JOBCARDNO,
  QUOTE_IMAGE.QUOTENO,
  QU_SALES_ORDER_IMAGE.SALESORDERNO,  
  EMP_IMAGE.EMPLOYEENO,
  
  iif(
  coalesce(  
  STOCK_IMAGE.STOCKNO,
  ST_GOODS_RECEIVING_IMAGE.GRVNO,
  GL_IMAGE.AUDITNO,
  GL_IMAGE.GLDETAILNO,
  GL_IMAGE.AJNO,
  GL_IMAGE.CJNO,
  DB_IMAGE.CUSTNO,
  C_IMPORTANTNUMBERS_IMAGES.IMPORTANTNUMBERNO,
  C_DOCUMENT_IMAGE_UNASSOCIATED.UNASSOCIATEDIMG,
  DB_SERVICEITEM_IMAGE.SERVICEITEMNO,
  JOBCARD_IMAGE.JOBCARDNO,
  QUOTE_IMAGE.QUOTENO,
  QU_SALES_ORDER_IMAGE.SALESORDERNO,
  ST_RETURN_TO_SUPPLIER_IMAGE.RTSNO,
  STGROUPS_IMAGE.GROUPNO,
  EMP_IMAGE.EMPLOYEENO
  ) is not null,1,0)  as in_use,
  0 as selected,
  '' as fingerprint,
  0 as dupcount,
  STMASTER.DESCRIPTION1 as stock_description,
  ST_RETURN_TO_SUPPLIER_IMAGE.RTSNO,
  STGROUPS_IMAGE.GROUPNO as stockgroupno,
  0 as stockimgcount,
  GLDETAIL.GLDATE,
  ST_GOODS_RECEIVING.ARRIVED_DATE as GRN_ARRIVED_DATE,
  coalesce(GLDETAIL.GLDATE,ST_GOODS_RECEIVING.ARRIVED_DATE) as datum
FROM
  C_DOCUMENT_IMAGE
  LEFT JOIN STOCK_IMAGE ON STOCK_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN ST_GOODS_RECEIVING_IMAGE ON ST_GOODS_RECEIVING_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  left join ST_GOODS_RECEIVING on ST_GOODS_RECEIVING.GRVNO = ST_GOODS_RECEIVING_IMAGE.GRVNO
  LEFT JOIN GL_IMAGE ON GL_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN DB_IMAGE ON DB_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN C_IMPORTANTNUMBERS_IMAGES ON C_IMPORTANTNUMBERS_IMAGES.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN C_DOCUMENT_IMAGE_UNASSOCIATED ON C_DOCUMENT_IMAGE_UNASSOCIATED.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN DB_SERVICEITEM_IMAGE ON DB_SERVICEITEM_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN JOBCARD_IMAGE ON JOBCARD_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN QUOTE_IMAGE ON QUOTE_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN QU_SALES_ORDER_IMAGE ON QU_SALES_ORDER_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN ST_RETURN_TO_SUPPLIER_IMAGE ON ST_RETURN_TO_SUPPLIER_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  left join STMASTER on stmaster.stockno = STOCK_IMAGE.STOCKNO         
  left join STGROUPS_IMAGE on STGROUPS_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  left join EMP_IMAGE on EMP_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  left join GLDETAIL on (GL_IMAGE.GLDETAILNO = GLDETAIL.DETAILNO)
ORDER BY
  Octet_Length(C_DOCUMENT_IMAGE.BITS) DESC
  ]]></sql>.Value
        End Get
     End Property
     ''' <summary>
     ''' Count of the rows the select above returns. The whole select is used as a derived table, so
     ''' rows repeated by the joins are counted too.
     ''' </summary>
     <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The inner text repeats __SQL_Select_All word for word. Any change to the joins or
            ' filters there must be copied here, or the count will stop matching the rows
            ' returned.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  C_DOCUMENT_IMAGE.NAME,
  C_DOCUMENT_IMAGE.DESCRIPTION,
  C_DOCUMENT_IMAGE.DOCIMGNO,      
  C_DOCUMENT_IMAGE.TAG,        
  C_DOCUMENT_IMAGE."TYPE" as doctype,
  C_DOCUMENT_IMAGE.ORDERER,
  (Octet_Length(C_DOCUMENT_IMAGE.BITS) / 1024.0) AS doc_size,
  STOCK_IMAGE.STOCKNO,
  ST_GOODS_RECEIVING_IMAGE.GRVNO,
  GL_IMAGE.AUDITNO,
  GL_IMAGE.GLDETAILNO,
  GL_IMAGE.AJNO,
  GL_IMAGE.CJNO,
  DB_IMAGE.CUSTNO,
  C_IMPORTANTNUMBERS_IMAGES.IMPORTANTNUMBERNO,
  C_DOCUMENT_IMAGE_UNASSOCIATED.UNASSOCIATEDIMG,
  DB_SERVICEITEM_IMAGE.SERVICEITEMNO,
  JOBCARD_IMAGE.JOBCARDNO,
  QUOTE_IMAGE.QUOTENO,
  QU_SALES_ORDER_IMAGE.SALESORDERNO,  
  EMP_IMAGE.EMPLOYEENO,
  
  iif(
  coalesce(  
  STOCK_IMAGE.STOCKNO,
  ST_GOODS_RECEIVING_IMAGE.GRVNO,
  GL_IMAGE.AUDITNO,
  GL_IMAGE.GLDETAILNO,
  GL_IMAGE.AJNO,
  GL_IMAGE.CJNO,
  DB_IMAGE.CUSTNO,
  C_IMPORTANTNUMBERS_IMAGES.IMPORTANTNUMBERNO,
  C_DOCUMENT_IMAGE_UNASSOCIATED.UNASSOCIATEDIMG,
  DB_SERVICEITEM_IMAGE.SERVICEITEMNO,
  JOBCARD_IMAGE.JOBCARDNO,
  QUOTE_IMAGE.QUOTENO,
  QU_SALES_ORDER_IMAGE.SALESORDERNO,
  ST_RETURN_TO_SUPPLIER_IMAGE.RTSNO,
  STGROUPS_IMAGE.GROUPNO,
  EMP_IMAGE.EMPLOYEENO
  ) is not null,1,0)  as in_use,
  0 as selected,
  '' as fingerprint,
  0 as dupcount,
  STMASTER.DESCRIPTION1 as stock_description,
  ST_RETURN_TO_SUPPLIER_IMAGE.RTSNO,
  STGROUPS_IMAGE.GROUPNO as stockgroupno,
  0 as stockimgcount,
  GLDETAIL.GLDATE,
  ST_GOODS_RECEIVING.ARRIVED_DATE as GRN_ARRIVED_DATE,
  coalesce(GLDETAIL.GLDATE,ST_GOODS_RECEIVING.ARRIVED_DATE) as datum
FROM
  C_DOCUMENT_IMAGE
  LEFT JOIN STOCK_IMAGE ON STOCK_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN ST_GOODS_RECEIVING_IMAGE ON ST_GOODS_RECEIVING_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  left join ST_GOODS_RECEIVING on ST_GOODS_RECEIVING.GRVNO = ST_GOODS_RECEIVING_IMAGE.GRVNO
  LEFT JOIN GL_IMAGE ON GL_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN DB_IMAGE ON DB_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN C_IMPORTANTNUMBERS_IMAGES ON C_IMPORTANTNUMBERS_IMAGES.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN C_DOCUMENT_IMAGE_UNASSOCIATED ON C_DOCUMENT_IMAGE_UNASSOCIATED.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN DB_SERVICEITEM_IMAGE ON DB_SERVICEITEM_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN JOBCARD_IMAGE ON JOBCARD_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN QUOTE_IMAGE ON QUOTE_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN QU_SALES_ORDER_IMAGE ON QU_SALES_ORDER_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  LEFT JOIN ST_RETURN_TO_SUPPLIER_IMAGE ON ST_RETURN_TO_SUPPLIER_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  left join STMASTER on stmaster.stockno = STOCK_IMAGE.STOCKNO         
  left join STGROUPS_IMAGE on STGROUPS_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  left join EMP_IMAGE on EMP_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
  left join GLDETAIL on (GL_IMAGE.GLDETAILNO = GLDETAIL.DETAILNO)
ORDER BY
  Octet_Length(C_DOCUMENT_IMAGE.BITS) DESC
  )]]></sql>.Value
        End Get
     End Property
 #End Region 'SQL

End Class
End Namespace
