' Holds one asset record as typed properties and moves it between a database row, a name-keyed
' dictionary and a data-contract serialized form. Each property setter first normalizes the
' incoming value: strings are truncated, and decimals are clamped to a precision/scale bound
' unless the owning context is loading. The setter then routes the value through PropertyModify
' and raises PropertyHasChanged only when the stored value really differs. The bulk loaders
' _FromDictionary and _FromSQLReader write the private fields directly, so they skip truncation,
' PropertyModify and change notification, while _ToDictionary reads those same fields back out.
' _Fields lists the 29 column names with their types, and every loader and the dictionary export
' use these names as keys, so a new column must be added to all of them and given a matching
' property.
Imports System.Runtime.Serialization

Namespace DD.Assets
	''' <summary>
	''' DataContract means only members marked DataMember are serialized. The IgnoreDataMember
	''' metadata properties and assetid_NiceID therefore stay out of the contract, while the 29
	''' column properties go in.
	''' </summary>
	<Serializable, DataContract()>
	Public Class Assetreg
		Inherits DDbase

		''' <summary>
		''' The fixed table name, marked IgnoreDataMember so it never travels with serialized data.
		''' </summary>
		<IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
			Get
				Return "ASSETREG"
			End Get
		End Property
		''' <summary>
		''' Exposes assetid as an untyped key. The setter goes through the assetid property, so
		''' PropertyModify and change notification run just as for a direct assignment.
		''' </summary>
		<IgnoreDataMember()> Public Overrides Property __primarykey() As Object
			Get
				Return Me.assetid
			End Get
			Set(ByVal value As Object)
				' CType from Object follows Visual Basic conversion rules: a boxed Long or the
				' string "7" becomes 7, Nothing becomes 0, and a non-numeric string throws
				' InvalidCastException.
				Me.assetid = CType(value, Integer)
			End Set
		End Property
		''' <summary>
		''' Must match the "assetid" key used in _Fields, in both dictionary methods and in the
		''' reader column lookup.
		''' </summary>
		<IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "assetid"
			End Get
		End Property
		''' <summary>
		''' Text form of the key, so 1205 becomes "1205". It has no DataMember attribute, so it is
		''' not part of the serialized contract.
		''' </summary>
		Public ReadOnly Property assetid_NiceID() As String
			Get
				Return Me.assetid.ToString()
			End Get
		End Property

		#region "Fields"
		Private _assetid As Integer
		''' <summary>
		''' Integer setters all follow this pattern: the value goes through PropertyModify first,
		''' and only its result is compared and stored. Assigning the same number twice raises
		''' PropertyHasChanged only on the first assignment.
		''' </summary>
		<DataMember()> Public Overridable Property assetid() As Integer
			Get
				Return Me._assetid
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				' Value and value are the same parameter, since Visual Basic names are
				' case-insensitive. If PropertyModify returns Nothing, CType turns it into 0,
				' which is then compared like any other number.
				Value = CType(PropertyModify("assetid", value), Integer)
				If Me._assetid <> Value Then
					changed = True
				End If
				If changed Then
					Me._assetid = value
					PropertyHasChanged("assetid")
				End If
			End Set
		End Property
		Private _barcode As String
		''' <summary>
		''' Strings longer than 16 characters are cut to their first 16 before PropertyModify sees
		''' them.
		''' </summary>
		<DataMember()> Public Overridable Property barcode() As String
			Get
				Return Me._barcode
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' Nothing skips the length check entirely and goes straight to PropertyModify.
				If Value IsNot Nothing Then
					' Truncation sets changed up front, so the value is stored and announced even
					' when the cut text equals the current value. For example, with
					' "ABCDEFGHIJKLMNOP" stored, assigning "ABCDEFGHIJKLMNOPQRS" still raises
					' PropertyHasChanged.
					If value.Length > 16 Then
						Value = value.Substring(0, 16)
						changed = True
					End If
				End If
				Value = CType(PropertyModify("barcode", value), String)
				' Nothing replacing Nothing is no change; Nothing replacing text is a change.
				If Value Is Nothing Then
					If Me._barcode IsNot Nothing Then
						changed = True
					End If
				ElseIf Not Value.Equals(Me._barcode) Then
					changed = True
				End If
				If changed Then
					Me._barcode = value
					PropertyHasChanged("barcode")
				End If
			End Set
		End Property
		Private _brancho As Integer
		<DataMember()> Public Overridable Property brancho() As Integer
			Get
				Return Me._brancho
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				Value = CType(PropertyModify("brancho", value), Integer)
				If Me._brancho <> Value Then
					changed = True
				End If
				If changed Then
					Me._brancho = value
					PropertyHasChanged("brancho")
				End If
			End Set
		End Property
		Private _category As Integer
		<DataMember()> Public Overridable Property category() As Integer
			Get
				Return Me._category
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				Value = CType(PropertyModify("category", value), Integer)
				If Me._category <> Value Then
					changed = True
				End If
				If changed Then
					Me._category = value
					PropertyHasChanged("category")
				End If
			End Set
		End Property
		Private _comment As Byte()
		''' <summary>
		''' Byte arrays are not compared at all. Every assignment, even of the same array instance,
		''' stores the value and raises PropertyHasChanged, and no length limit is applied.
		''' </summary>
		<DataMember()> Public Overridable Property comment() As Byte()
			Get
				Return Me._comment
			End Get
			Set(ByVal value As Byte())
				Dim changed As Boolean = False
				Value = DirectCast(PropertyModify("comment", value), Byte())
				' Forcing changed to True is what makes every assignment count. A content
				' comparison would be needed to suppress notifications for identical bytes.
				changed = True
				If changed Then
					Me._comment = value
					PropertyHasChanged("comment")
				End If
			End Set
		End Property
		Private _contractprice As Decimal
		''' <summary>
		''' Decimal setters clamp to the range given by MaxValuePrecisionScale and
		''' MinValuePrecisionScale before PropertyModify runs, using the column's precision and
		''' scale (11, 2 here).
		''' </summary>
		<DataMember()> Public Overridable Property contractprice() As Decimal
			Get
				Return Me._contractprice
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > MaxValuePrecisionScale(11, 2) Then
					' Clamping applies when there is no _ddx or when it is not loading, and OrElse
					' keeps _loading from being read on Nothing. While loading, out-of-range
					' values are kept exactly as they arrive.
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MaxValuePrecisionScale(11, 2)
					End If
				End If
				If Value < MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MinValuePrecisionScale(11, 2)
					End If
				End If
				' The clamp happens before PropertyModify, so PropertyModify's result is stored as
				' returned, with no second range check.
				Value = CType(PropertyModify("contractprice", value), Decimal)
				' Decimal comparison is numeric and ignores scale, so replacing 5.0 with 5.00 is
				' not a change and the stored scale stays 5.0.
				If Me._contractprice <> Value Then
					changed = True
				End If
				If changed Then
					Me._contractprice = value
					PropertyHasChanged("contractprice")
				End If
			End Set
		End Property
		Private _currentvalue As Decimal
		''' <summary>
		''' Same clamping, loading exception and numeric change test as contractprice, with the 11,
		''' 2 bounds.
		''' </summary>
		<DataMember()> Public Overridable Property currentvalue() As Decimal
			Get
				Return Me._currentvalue
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MaxValuePrecisionScale(11, 2)
					End If
				End If
				If Value < MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MinValuePrecisionScale(11, 2)
					End If
				End If
				Value = CType(PropertyModify("currentvalue", value), Decimal)
				If Me._currentvalue <> Value Then
					changed = True
				End If
				If changed Then
					Me._currentvalue = value
					PropertyHasChanged("currentvalue")
				End If
			End Set
		End Property
		Private _dateedit As Nullable(Of Date)
		''' <summary>
		''' Date setters compare Nullable values: empty replacing empty is no change, and empty
		''' replacing a date is a change.
		''' </summary>
		<DataMember()> Public Overridable Property dateedit() As Nullable(Of Date)
			Get
				Return Me._dateedit
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
				' DirectCast unboxes PropertyModify's Object result. A boxed Date and Nothing both
				' convert, giving a set or an empty Nullable.
				value = DirectCast(PropertyModify("dateedit", value), Nullable(Of Date))
				If Not value.HasValue Then
					If Me._dateedit.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._dateedit) Then
					changed = True
				End If
				If changed Then
					Me._dateedit = value
					PropertyHasChanged("dateedit")
				End If
			End Set
		End Property
		Private _datemaint As Nullable(Of Date)
		''' <summary>
		''' Same empty/date change rules and tick comparison as dateedit.
		''' </summary>
		<DataMember()> Public Overridable Property datemaint() As Nullable(Of Date)
			Get
				Return Me._datemaint
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
				value = DirectCast(PropertyModify("datemaint", value), Nullable(Of Date))
				If Not value.HasValue Then
					If Me._datemaint.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._datemaint) Then
					changed = True
				End If
				If changed Then
					Me._datemaint = value
					PropertyHasChanged("datemaint")
				End If
			End Set
		End Property
		Private _datepurchased As Nullable(Of Date)
		''' <summary>
		''' Same Nullable comparison as dateedit, so reassigning an identical date raises nothing.
		''' </summary>
		<DataMember()> Public Overridable Property datepurchased() As Nullable(Of Date)
			Get
				Return Me._datepurchased
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
				value = DirectCast(PropertyModify("datepurchased", value), Nullable(Of Date))
				If Not value.HasValue Then
					If Me._datepurchased.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._datepurchased) Then
					changed = True
				End If
				If changed Then
					Me._datepurchased = value
					PropertyHasChanged("datepurchased")
				End If
			End Set
		End Property
		Private _datesold As Nullable(Of Date)
		''' <summary>
		''' Same Nullable comparison; clearing a set date to empty stores Nothing and raises
		''' PropertyHasChanged.
		''' </summary>
		<DataMember()> Public Overridable Property datesold() As Nullable(Of Date)
			Get
				Return Me._datesold
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
				value = DirectCast(PropertyModify("datesold", value), Nullable(Of Date))
				If Not value.HasValue Then
					If Me._datesold.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._datesold) Then
					changed = True
				End If
				If changed Then
					Me._datesold = value
					PropertyHasChanged("datesold")
				End If
			End Set
		End Property
		Private _depacc As Integer
		''' <summary>
		''' Plain integer field with the same PropertyModify-then-compare rule as assetid.
		''' </summary>
		<DataMember()> Public Overridable Property depacc() As Integer
			Get
				Return Me._depacc
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				Value = CType(PropertyModify("depacc", value), Integer)
				If Me._depacc <> Value Then
					changed = True
				End If
				If changed Then
					Me._depacc = value
					PropertyHasChanged("depacc")
				End If
			End Set
		End Property
		Private _depinitial As Decimal
		''' <summary>
		''' Clamped to the 11, 2 bounds, like contractprice, unless _ddx is loading.
		''' </summary>
		<DataMember()> Public Overridable Property depinitial() As Decimal
			Get
				Return Me._depinitial
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MaxValuePrecisionScale(11, 2)
					End If
				End If
				If Value < MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MinValuePrecisionScale(11, 2)
					End If
				End If
				Value = CType(PropertyModify("depinitial", value), Decimal)
				If Me._depinitial <> Value Then
					changed = True
				End If
				If changed Then
					Me._depinitial = value
					PropertyHasChanged("depinitial")
				End If
			End Set
		End Property
		Private _deprate As Decimal
		''' <summary>
		''' Uses the same 11, 2 bounds as the money columns, so it is clamped in the same way when
		''' not loading.
		''' </summary>
		<DataMember()> Public Overridable Property deprate() As Decimal
			Get
				Return Me._deprate
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MaxValuePrecisionScale(11, 2)
					End If
				End If
				If Value < MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MinValuePrecisionScale(11, 2)
					End If
				End If
				Value = CType(PropertyModify("deprate", value), Decimal)
				If Me._deprate <> Value Then
					changed = True
				End If
				If changed Then
					Me._deprate = value
					PropertyHasChanged("deprate")
				End If
			End Set
		End Property
		Private _deptodate As Decimal
		''' <summary>
		''' Clamped to the 11, 2 bounds; a value only differing in scale from the stored one raises
		''' nothing.
		''' </summary>
		<DataMember()> Public Overridable Property deptodate() As Decimal
			Get
				Return Me._deptodate
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MaxValuePrecisionScale(11, 2)
					End If
				End If
				If Value < MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MinValuePrecisionScale(11, 2)
					End If
				End If
				Value = CType(PropertyModify("deptodate", value), Decimal)
				If Me._deptodate <> Value Then
					changed = True
				End If
				If changed Then
					Me._deptodate = value
					PropertyHasChanged("deptodate")
				End If
			End Set
		End Property
		Private _depyears As Decimal
		''' <summary>
		''' Same 11, 2 clamping and numeric comparison as the other decimal columns.
		''' </summary>
		<DataMember()> Public Overridable Property depyears() As Decimal
			Get
				Return Me._depyears
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MaxValuePrecisionScale(11, 2)
					End If
				End If
				If Value < MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MinValuePrecisionScale(11, 2)
					End If
				End If
				Value = CType(PropertyModify("depyears", value), Decimal)
				If Me._depyears <> Value Then
					changed = True
				End If
				If changed Then
					Me._depyears = value
					PropertyHasChanged("depyears")
				End If
			End Set
		End Property
		Private _description As String
		''' <summary>
		''' Cut to 60 characters before PropertyModify, so a 75-character value keeps its first 60.
		''' As with barcode, a cut marks the property changed even if the result matches the stored
		''' text.
		''' </summary>
		<DataMember()> Public Overridable Property description() As String
			Get
				Return Me._description
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If Value IsNot Nothing Then
					If value.Length > 60 Then
						Value = value.Substring(0, 60)
						changed = True
					End If
				End If
				Value = CType(PropertyModify("description", value), String)
				If Value Is Nothing Then
					If Me._description IsNot Nothing Then
						changed = True
					End If
				ElseIf Not Value.Equals(Me._description) Then
					changed = True
				End If
				If changed Then
					Me._description = value
					PropertyHasChanged("description")
				End If
			End Set
		End Property
		Private _grvno As String
		''' <summary>
		''' The limit here is 30 characters. A 31-character value loses its last character and
		''' always raises PropertyHasChanged.
		''' </summary>
		<DataMember()> Public Overridable Property grvno() As String
			Get
				Return Me._grvno
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If Value IsNot Nothing Then
					If value.Length > 30 Then
						Value = value.Substring(0, 30)
						changed = True
					End If
				End If
				Value = CType(PropertyModify("grvno", value), String)
				If Value Is Nothing Then
					If Me._grvno IsNot Nothing Then
						changed = True
					End If
				ElseIf Not Value.Equals(Me._grvno) Then
					changed = True
				End If
				If changed Then
					Me._grvno = value
					PropertyHasChanged("grvno")
				End If
			End Set
		End Property
		Private _location As Integer
		''' <summary>
		''' Integer field; the change is raised only when PropertyModify's result differs from the
		''' stored number.
		''' </summary>
		<DataMember()> Public Overridable Property location() As Integer
			Get
				Return Me._location
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				Value = CType(PropertyModify("location", value), Integer)
				If Me._location <> Value Then
					changed = True
				End If
				If changed Then
					Me._location = value
					PropertyHasChanged("location")
				End If
			End Set
		End Property
		Private _modelno As String
		''' <summary>
		''' 60-character limit, with the same truncation and case-sensitive comparison as
		''' description.
		''' </summary>
		<DataMember()> Public Overridable Property modelno() As String
			Get
				Return Me._modelno
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If Value IsNot Nothing Then
					If value.Length > 60 Then
						Value = value.Substring(0, 60)
						changed = True
					End If
				End If
				Value = CType(PropertyModify("modelno", value), String)
				If Value Is Nothing Then
					If Me._modelno IsNot Nothing Then
						changed = True
					End If
				ElseIf Not Value.Equals(Me._modelno) Then
					changed = True
				End If
				If changed Then
					Me._modelno = value
					PropertyHasChanged("modelno")
				End If
			End Set
		End Property
		Private _nota As String
		''' <summary>
		''' The longest text limit in this class, 200 characters. Longer text is cut and always
		''' counts as changed.
		''' </summary>
		<DataMember()> Public Overridable Property nota() As String
			Get
				Return Me._nota
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If Value IsNot Nothing Then
					If value.Length > 200 Then
						Value = value.Substring(0, 200)
						changed = True
					End If
				End If
				Value = CType(PropertyModify("nota", value), String)
				If Value Is Nothing Then
					If Me._nota IsNot Nothing Then
						changed = True
					End If
				ElseIf Not Value.Equals(Me._nota) Then
					changed = True
				End If
				If changed Then
					Me._nota = value
					PropertyHasChanged("nota")
				End If
			End Set
		End Property
		Private _pr As Decimal
		''' <summary>
		''' 11, 2 bounds, clamped only when not loading.
		''' </summary>
		<DataMember()> Public Overridable Property pr() As Decimal
			Get
				Return Me._pr
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MaxValuePrecisionScale(11, 2)
					End If
				End If
				If Value < MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MinValuePrecisionScale(11, 2)
					End If
				End If
				Value = CType(PropertyModify("pr", value), Decimal)
				If Me._pr <> Value Then
					changed = True
				End If
				If changed Then
					Me._pr = value
					PropertyHasChanged("pr")
				End If
			End Set
		End Property
		Private _qty As Decimal
		''' <summary>
		''' Uses the (18, 4) pair rather than (11, 2), the same pair _FromSQLReader uses when
		''' capping this column.
		''' </summary>
		<DataMember()> Public Overridable Property qty() As Decimal
			Get
				Return Me._qty
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > MaxValuePrecisionScale(18, 4) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MaxValuePrecisionScale(18, 4)
					End If
				End If
				If Value < MinValuePrecisionScale(18, 4) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						Value = MinValuePrecisionScale(18, 4)
					End If
				End If
				Value = CType(PropertyModify("qty", value), Decimal)
				If Me._qty <> Value Then
					changed = True
				End If
				If changed Then
					Me._qty = value
					PropertyHasChanged("qty")
				End If
			End Set
		End Property
		Private _serialno As String
		''' <summary>
		''' 60-character limit, truncated before PropertyModify.
		''' </summary>
		<DataMember()> Public Overridable Property serialno() As String
			Get
				Return Me._serialno
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If Value IsNot Nothing Then
					If value.Length > 60 Then
						Value = value.Substring(0, 60)
						changed = True
					End If
				End If
				Value = CType(PropertyModify("serialno", value), String)
				If Value Is Nothing Then
					If Me._serialno IsNot Nothing Then
						changed = True
					End If
				ElseIf Not Value.Equals(Me._serialno) Then
					changed = True
				End If
				If changed Then
					Me._serialno = value
					PropertyHasChanged("serialno")
				End If
			End Set
		End Property
		Private _serverno As Integer
		''' <summary>
		''' Integer field with the usual compare-then-notify rule.
		''' </summary>
		<DataMember()> Public Overridable Property serverno() As Integer
			Get
				Return Me._serverno
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				Value = CType(PropertyModify("serverno", value), Integer)
				If Me._serverno <> Value Then
					changed = True
				End If
				If changed Then
					Me._serverno = value
					PropertyHasChanged("serverno")
				End If
			End Set
		End Property
		Private _servicecontract As Integer
		''' <summary>
		''' Integer field; assigning the stored value again is silently ignored.
		''' </summary>
		<DataMember()> Public Overridable Property servicecontract() As Integer
			Get
				Return Me._servicecontract
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				Value = CType(PropertyModify("servicecontract", value), Integer)
				If Me._servicecontract <> Value Then
					changed = True
				End If
				If changed Then
					Me._servicecontract = value
					PropertyHasChanged("servicecontract")
				End If
			End Set
		End Property
		Private _supplier As Integer
		''' <summary>
		''' Integer field with the same PropertyModify-then-compare rule.
		''' </summary>
		<DataMember()> Public Overridable Property supplier() As Integer
			Get
				Return Me._supplier
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				Value = CType(PropertyModify("supplier", value), Integer)
				If Me._supplier <> Value Then
					changed = True
				End If
				If changed Then
					Me._supplier = value
					PropertyHasChanged("supplier")
				End If
			End Set
		End Property
		Private _suppliermaint As Integer
		''' <summary>
		''' Integer field; a PropertyModify result of Nothing becomes 0 before the comparison.
		''' </summary>
		<DataMember()> Public Overridable Property suppliermaint() As Integer
			Get
				Return Me._suppliermaint
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				Value = CType(PropertyModify("suppliermaint", value), Integer)
				If Me._suppliermaint <> Value Then
					changed = True
				End If
				If changed Then
					Me._suppliermaint = value
					PropertyHasChanged("suppliermaint")
				End If
			End Set
		End Property
		Private _useredit As Integer
		''' <summary>
		''' Integer field, the last column in every list in this class.
		''' </summary>
		<DataMember()> Public Overridable Property useredit() As Integer
			Get
				Return Me._useredit
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				Value = CType(PropertyModify("useredit", value), Integer)
				If Me._useredit <> Value Then
					changed = True
				End If
				If changed Then
					Me._useredit = value
					PropertyHasChanged("useredit")
				End If
			End Set
		End Property
		#end region


		''' <summary>
		''' Builds a new name-to-type map on each call, with capacity 29 matching the number of
		''' entries added. The types match the backing fields, including Nullable(Of Date) for dates
		''' and Byte() for comment. This map is what _SanitizeDictionary passes to
		''' SanitizeDictionary.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim fieldlist As New Dictionary(Of String, Type)(29)
			fieldlist.Add("assetid", GetType(Integer))
			fieldlist.Add("barcode", GetType(String))
			fieldlist.Add("brancho", GetType(Integer))
			fieldlist.Add("category", GetType(Integer))
			fieldlist.Add("comment", GetType(Byte()))
			fieldlist.Add("contractprice", GetType(Decimal))
			fieldlist.Add("currentvalue", GetType(Decimal))
			fieldlist.Add("dateedit", GetType(Nullable(Of Date)))
			fieldlist.Add("datemaint", GetType(Nullable(Of Date)))
			fieldlist.Add("datepurchased", GetType(Nullable(Of Date)))
			fieldlist.Add("datesold", GetType(Nullable(Of Date)))
			fieldlist.Add("depacc", GetType(Integer))
			fieldlist.Add("depinitial", GetType(Decimal))
			fieldlist.Add("deprate", GetType(Decimal))
			fieldlist.Add("deptodate", GetType(Decimal))
			fieldlist.Add("depyears", GetType(Decimal))
			fieldlist.Add("description", GetType(String))
			fieldlist.Add("grvno", GetType(String))
			fieldlist.Add("location", GetType(Integer))
			fieldlist.Add("modelno", GetType(String))
			fieldlist.Add("nota", GetType(String))
			fieldlist.Add("pr", GetType(Decimal))
			fieldlist.Add("qty", GetType(Decimal))
			fieldlist.Add("serialno", GetType(String))
			fieldlist.Add("serverno", GetType(Integer))
			fieldlist.Add("servicecontract", GetType(Integer))
			fieldlist.Add("supplier", GetType(Integer))
			fieldlist.Add("suppliermaint", GetType(Integer))
			fieldlist.Add("useredit", GetType(Integer))
			Return fieldlist
		End Function
		''' <summary>
		''' Passes this class's column map and the caller's dictionary to the inherited
		''' SanitizeDictionary and returns its result.
		''' </summary>
		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return SanitizeDictionary(_Fields, dict)
		End Function
		''' <summary>
		''' Copies values from a name-keyed dictionary straight into the backing fields. Missing
		''' keys leave their fields unchanged, so a partial dictionary updates only the named
		''' columns. Because the properties are bypassed, there is no truncation, clamping,
		''' PropertyModify call or PropertyHasChanged notification.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			' Sanitizing is opt-in; with the default False the dictionary is used as given. A
			' Nothing dictionary then makes the first TryGetValue throw NullReferenceException.
			If sanitize Then dict = _SanitizeDictionary(dict)
			' o is overwritten by each TryGetValue, so no value carries over from one key to the
			' next.
			Dim o As Object = Nothing
			If dict.TryGetValue("assetid", o) Then
				' DBNull maps to Nothing. For Integer and Decimal fields that means 0, for strings
				' and arrays a null reference, and for dates an empty Nullable.
				If o Is DBNull.Value Then
					Me._assetid = Nothing
				Else
					' CType from Object follows Visual Basic conversion rules, so a boxed Long or
					' a numeric string is accepted. A value that cannot convert throws
					' InvalidCastException, and the fields assigned before it stay changed.
					Me._assetid = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("barcode", o) Then
				If o Is DBNull.Value Then
					Me._barcode = Nothing
				Else
					Me._barcode = CType(o, String)
				End If
			End If
			If dict.TryGetValue("brancho", o) Then
				If o Is DBNull.Value Then
					Me._brancho = Nothing
				Else
					Me._brancho = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("category", o) Then
				If o Is DBNull.Value Then
					Me._category = Nothing
				Else
					Me._category = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("comment", o) Then
				If o Is DBNull.Value Then
					Me._comment = Nothing
				Else
					' The array reference itself is stored, so the caller's array and this object
					' share the same bytes.
					Me._comment = CType(o, Byte())
				End If
			End If
			If dict.TryGetValue("contractprice", o) Then
				If o Is DBNull.Value Then
					Me._contractprice = Nothing
				Else
					' No range clamp is applied here: a decimal beyond the 11, 2 bounds is stored
					' as given.
					Me._contractprice = CType(o, Decimal)
				End If
			End If
			If dict.TryGetValue("currentvalue", o) Then
				If o Is DBNull.Value Then
					Me._currentvalue = Nothing
				Else
					Me._currentvalue = CType(o, Decimal)
				End If
			End If
			If dict.TryGetValue("dateedit", o) Then
				If o Is DBNull.Value Then
					Me._dateedit = Nothing
				Else
					' Assigns the Object directly, relying on implicit conversion to Nullable(Of
					' Date); a boxed Date is stored as a set value.
					Me._dateedit = o
				End If
			End If
			If dict.TryGetValue("datemaint", o) Then
				If o Is DBNull.Value Then
					Me._datemaint = Nothing
				Else
					Me._datemaint = o
				End If
			End If
			If dict.TryGetValue("datepurchased", o) Then
				If o Is DBNull.Value Then
					Me._datepurchased = Nothing
				Else
					Me._datepurchased = o
				End If
			End If
			If dict.TryGetValue("datesold", o) Then
				If o Is DBNull.Value Then
					Me._datesold = Nothing
				Else
					Me._datesold = o
				End If
			End If
			If dict.TryGetValue("depacc", o) Then
				If o Is DBNull.Value Then
					Me._depacc = Nothing
				Else
					Me._depacc = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("depinitial", o) Then
				If o Is DBNull.Value Then
					Me._depinitial = Nothing
				Else
					Me._depinitial = CType(o, Decimal)
				End If
			End If
			If dict.TryGetValue("deprate", o) Then
				If o Is DBNull.Value Then
					Me._deprate = Nothing
				Else
					Me._deprate = CType(o, Decimal)
				End If
			End If
			If dict.TryGetValue("deptodate", o) Then
				If o Is DBNull.Value Then
					Me._deptodate = Nothing
				Else
					Me._deptodate = CType(o, Decimal)
				End If
			End If
			If dict.TryGetValue("depyears", o) Then
				If o Is DBNull.Value Then
					Me._depyears = Nothing
				Else
					Me._depyears = CType(o, Decimal)
				End If
			End If
			If dict.TryGetValue("description", o) Then
				If o Is DBNull.Value Then
					Me._description = Nothing
				Else
					' Text is stored untruncated, so a value longer than the 60 characters the
					' setter allows survives here.
					Me._description = CType(o, String)
				End If
			End If
			If dict.TryGetValue("grvno", o) Then
				If o Is DBNull.Value Then
					Me._grvno = Nothing
				Else
					Me._grvno = CType(o, String)
				End If
			End If
			If dict.TryGetValue("location", o) Then
				If o Is DBNull.Value Then
					Me._location = Nothing
				Else
					Me._location = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("modelno", o) Then
				If o Is DBNull.Value Then
					Me._modelno = Nothing
				Else
					Me._modelno = CType(o, String)
				End If
			End If
			If dict.TryGetValue("nota", o) Then
				If o Is DBNull.Value Then
					Me._nota = Nothing
				Else
					Me._nota = CType(o, String)
				End If
			End If
			If dict.TryGetValue("pr", o) Then
				If o Is DBNull.Value Then
					Me._pr = Nothing
				Else
					Me._pr = CType(o, Decimal)
				End If
			End If
			If dict.TryGetValue("qty", o) Then
				If o Is DBNull.Value Then
					Me._qty = Nothing
				Else
					' qty is stored without the bounds the setter applies.
					Me._qty = CType(o, Decimal)
				End If
			End If
			If dict.TryGetValue("serialno", o) Then
				If o Is DBNull.Value Then
					Me._serialno = Nothing
				Else
					Me._serialno = CType(o, String)
				End If
			End If
			If dict.TryGetValue("serverno", o) Then
				If o Is DBNull.Value Then
					Me._serverno = Nothing
				Else
					Me._serverno = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("servicecontract", o) Then
				If o Is DBNull.Value Then
					Me._servicecontract = Nothing
				Else
					Me._servicecontract = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("supplier", o) Then
				If o Is DBNull.Value Then
					Me._supplier = Nothing
				Else
					Me._supplier = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("suppliermaint", o) Then
				If o Is DBNull.Value Then
					Me._suppliermaint = Nothing
				Else
					Me._suppliermaint = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("useredit", o) Then
				If o Is DBNull.Value Then
					Me._useredit = Nothing
				Else
					Me._useredit = CType(o, Integer)
				End If
			End If
		End Sub
		''' <summary>
		''' Takes a snapshot of the backing fields under the same keys _Fields uses. Null fields are
		''' added as Nothing rather than DBNull, and empty dates box to Nothing. Feeding the result
		''' back through _FromDictionary turns those Nothing values into 0 for numeric fields and
		''' Nothing otherwise, which restores each field as it was.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim fieldlist As New Dictionary(Of String, Object)(29)
			fieldlist.Add("assetid", _assetid)
			fieldlist.Add("barcode", _barcode)
			fieldlist.Add("brancho", _brancho)
			fieldlist.Add("category", _category)
			' The comment array is added by reference, so editing its bytes through the dictionary
			' also changes this object.
			fieldlist.Add("comment", _comment)
			fieldlist.Add("contractprice", _contractprice)
			fieldlist.Add("currentvalue", _currentvalue)
			fieldlist.Add("dateedit", _dateedit)
			fieldlist.Add("datemaint", _datemaint)
			fieldlist.Add("datepurchased", _datepurchased)
			fieldlist.Add("datesold", _datesold)
			fieldlist.Add("depacc", _depacc)
			fieldlist.Add("depinitial", _depinitial)
			fieldlist.Add("deprate", _deprate)
			fieldlist.Add("deptodate", _deptodate)
			fieldlist.Add("depyears", _depyears)
			fieldlist.Add("description", _description)
			fieldlist.Add("grvno", _grvno)
			fieldlist.Add("location", _location)
			fieldlist.Add("modelno", _modelno)
			fieldlist.Add("nota", _nota)
			fieldlist.Add("pr", _pr)
			fieldlist.Add("qty", _qty)
			fieldlist.Add("serialno", _serialno)
			fieldlist.Add("serverno", _serverno)
			fieldlist.Add("servicecontract", _servicecontract)
			fieldlist.Add("supplier", _supplier)
			fieldlist.Add("suppliermaint", _suppliermaint)
			fieldlist.Add("useredit", _useredit)
			Return fieldlist
		End Function
		''' <summary>
		''' Reads the current row of an open reader, using colidx to map column names to ordinals.
		''' Columns missing from colidx are skipped and keep their current values. Fields are
		''' written directly, so no PropertyModify call or change notification happens.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim i As Integer = 0
			' i receives the ordinal for this column. IsDBNull is checked before any typed getter
			' because typed getters throw on a database NULL.
			If colidx.TryGetValue("assetid", i) Then
				If reader.IsDBNull(i) Then
					Me._assetid = Nothing
				Else
					' GetInt32 needs the provider to expose the column as a 32-bit integer; a
					' different column type can make it throw.
					Me._assetid = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("barcode", i) Then
				If reader.IsDBNull(i) Then
					Me._barcode = Nothing
				Else
					' Strings from the reader are not truncated to the setter's limits.
					Me._barcode = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("brancho", i) Then
				If reader.IsDBNull(i) Then
					Me._brancho = Nothing
				Else
					Me._brancho = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("category", i) Then
				If reader.IsDBNull(i) Then
					Me._category = Nothing
				Else
					Me._category = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("comment", i) Then
				If reader.IsDBNull(i) Then
					Me._comment = Nothing
				Else
					' GetValue returns Object, and DirectCast requires it to be a Byte() array,
					' otherwise it throws InvalidCastException.
					Me._comment = DirectCast(reader.GetValue(i), Byte())
				End If
			End If
			If colidx.TryGetValue("contractprice", i) Then
				If reader.IsDBNull(i) Then
					Me._contractprice = Nothing
				Else
					' Math.Min caps the value at the upper bound only. A value below
					' MinValuePrecisionScale(11, 2) is stored unchanged, unlike the setter, which
					' clamps both ends when not loading.
					Me._contractprice = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
				End If
			End If
			If colidx.TryGetValue("currentvalue", i) Then
				If reader.IsDBNull(i) Then
					Me._currentvalue = Nothing
				Else
					Me._currentvalue = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
				End If
			End If
			If colidx.TryGetValue("dateedit", i) Then
				If reader.IsDBNull(i) Then
					Me._dateedit = Nothing
				Else
					' The GetDateTime result is wrapped into the Nullable field; a NULL has
					' already been turned into an empty value in the branch above.
					Me._dateedit = reader.GetDateTime(i)
				End If
			End If
			If colidx.TryGetValue("datemaint", i) Then
				If reader.IsDBNull(i) Then
					Me._datemaint = Nothing
				Else
					Me._datemaint = reader.GetDateTime(i)
				End If
			End If
			If colidx.TryGetValue("datepurchased", i) Then
				If reader.IsDBNull(i) Then
					Me._datepurchased = Nothing
				Else
					Me._datepurchased = reader.GetDateTime(i)
				End If
			End If
			If colidx.TryGetValue("datesold", i) Then
				If reader.IsDBNull(i) Then
					Me._datesold = Nothing
				Else
					Me._datesold = reader.GetDateTime(i)
				End If
			End If
			If colidx.TryGetValue("depacc", i) Then
				If reader.IsDBNull(i) Then
					Me._depacc = Nothing
				Else
					Me._depacc = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("depinitial", i) Then
				If reader.IsDBNull(i) Then
					Me._depinitial = Nothing
				Else
					' Same upper-only cap as contractprice.
					Me._depinitial = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
				End If
			End If
			If colidx.TryGetValue("deprate", i) Then
				If reader.IsDBNull(i) Then
					Me._deprate = Nothing
				Else
					Me._deprate = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
				End If
			End If
			If colidx.TryGetValue("deptodate", i) Then
				If reader.IsDBNull(i) Then
					Me._deptodate = Nothing
				Else
					Me._deptodate = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
				End If
			End If
			If colidx.TryGetValue("depyears", i) Then
				If reader.IsDBNull(i) Then
					Me._depyears = Nothing
				Else
					Me._depyears = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
				End If
			End If
			If colidx.TryGetValue("description", i) Then
				If reader.IsDBNull(i) Then
					Me._description = Nothing
				Else
					Me._description = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("grvno", i) Then
				If reader.IsDBNull(i) Then
					Me._grvno = Nothing
				Else
					Me._grvno = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("location", i) Then
				If reader.IsDBNull(i) Then
					Me._location = Nothing
				Else
					Me._location = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("modelno", i) Then
				If reader.IsDBNull(i) Then
					Me._modelno = Nothing
				Else
					Me._modelno = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("nota", i) Then
				If reader.IsDBNull(i) Then
					Me._nota = Nothing
				Else
					Me._nota = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("pr", i) Then
				If reader.IsDBNull(i) Then
					Me._pr = Nothing
				Else
					Me._pr = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
				End If
			End If
			If colidx.TryGetValue("qty", i) Then
				If reader.IsDBNull(i) Then
					Me._qty = Nothing
				Else
					' The cap uses the 18, 4 bound, matching qty's setter.
					Me._qty = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(18, 4))
				End If
			End If
			If colidx.TryGetValue("serialno", i) Then
				If reader.IsDBNull(i) Then
					Me._serialno = Nothing
				Else
					Me._serialno = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("serverno", i) Then
				If reader.IsDBNull(i) Then
					Me._serverno = Nothing
				Else
					Me._serverno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("servicecontract", i) Then
				If reader.IsDBNull(i) Then
					Me._servicecontract = Nothing
				Else
					Me._servicecontract = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("supplier", i) Then
				If reader.IsDBNull(i) Then
					Me._supplier = Nothing
				Else
					Me._supplier = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("suppliermaint", i) Then
				If reader.IsDBNull(i) Then
					Me._suppliermaint = Nothing
				Else
					Me._suppliermaint = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("useredit", i) Then
				If reader.IsDBNull(i) Then
					Me._useredit = Nothing
				Else
					' Last column; the method ends here with no further step, so fields for
					' columns the query omitted keep whatever was loaded before.
					Me._useredit = reader.GetInt32(i)
				End If
			End If
		End Sub
	End Class
End Namespace
