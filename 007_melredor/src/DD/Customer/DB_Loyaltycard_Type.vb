' Maps one row of the DB_LOYALTYCARD_TYPE table to an object whose property setters normalise each
' value, pass it through PropertyModify and, only when the result differs from the stored one,
' store it and call PropertyHasChanged. Strings in the 255-limited columns are truncated, and
' decimals are clamped to the bounds given by MaxValuePrecisionScale unless _ddx._loading is set.
' The nullable custom_layoutno key is paired with a lazily loaded Custom_Layout object fetched
' through _ddx; any change of the key drops the cached object so it is fetched again for the new
' key. _FromDictionary, _ToDictionary and _FromSQLReader move whole rows in and out by reading and
' writing the backing fields directly, so they bypass the setters' checks and change
' notifications.
Imports melredor.DD.Common

Namespace DD.Customer
	''' <summary>
	''' Represents a row from the 'DB_LOYALTYCARD_TYPE' table
	''' </summary>
	<Serializable()>
	<System.Runtime.Serialization.DataContractAttribute()>
	Public Class Db_Loyaltycard_Type
		Inherits DDbase

#Region "Constructors"

#End Region
	
#Region "Properties"

		''' <summary>
		''' Table Name: 'DB_LOYALTYCARD_TYPE' (read-only)
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Overrides ReadOnly Property __table As String
			Get
				Return "DB_LOYALTYCARD_TYPE"
			End Get
		End Property
	
		''' <summary>
		''' Primary Key ColumnName 'loyaltycard_typeno', value of 'loyaltycard_typeno' column
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Overrides Property __primarykey As System.Object
			Get 
				' The generic key is the typed loyaltycard_typeno property, so reading returns the
				' boxed Integer.
				Return loyaltycard_typeno
			End Get
			Set
				' Writing goes through the typed setter, so PropertyModify and change notification
				' apply; the Object is converted to Integer at run time, and a value that cannot
				' convert throws.
				loyaltycard_typeno = value
			End Set
		End Property

		''' <summary>
		''' Primary Key Column name 'loyaltycard_typeno' (read-only)
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				' Must match the key used for this column in _Fields, _ToDictionary and the reader
				' column index.
				Return "loyaltycard_typeno"
			End Get
		End Property

		''' <summary>
		''' PrimaryKey = loyaltycard_typeno [int] <br/>
		''' </summary>
		Public ReadOnly Property loyaltycard_typeno_NiceID As String
			Get
				' A row whose key was never set has the Integer default, so this returns "0".
				Return loyaltycard_typeno.ToString()
			End Get
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property loyaltycard_typeno As Integer
			Get
				Return _loyaltycard_typeno
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False
				' The hook runs before the comparison, so whatever it returns is the value
				' compared and stored.
				value = PropertyModify("loyaltycard_typeno", value)
				' Assigning the current value stores nothing and raises no change notification.
				If (_loyaltycard_typeno <> value) Then _changed = True
				If _changed Then
					_loyaltycard_typeno = value
					PropertyHasChanged("loyaltycard_typeno")
				End If
			End Set
		End Property
		Private _loyaltycard_typeno As Integer

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property cardname As String
			Get
				Return _cardname
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				' A 300-character value keeps only its first 255 characters, and the change is
				' then forced even if that truncated text equals the stored value.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					_changed = True
				End If
				' The hook sees the already truncated text, and its result is not truncated again.
				value = PropertyModify("cardname", value)
				' Nothing versus a stored string counts as a change; an empty string and Nothing
				' are treated as different.
				If value Is Nothing Then 
					If Not _cardname Is Nothing Then _changed = True
				Else
					' String.Equals is an ordinal, case-sensitive comparison, so "Gold" replacing
					' "gold" counts as a change.
					If Not value.Equals(_cardname) Then _changed = True
				End If
				If _changed Then
					_cardname = value
					PropertyHasChanged("cardname")
				End If
			End Set
		End Property
		Private _cardname As String

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property description As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				' Same 255-character truncation and forced change as cardname.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					_changed = True
				End If
				value = PropertyModify("description", value)
				If value Is Nothing Then 
					If Not _description Is Nothing Then _changed = True
				Else
					If Not value.Equals(_description) Then _changed = True
				End If
				If _changed Then
					_description = value
					PropertyHasChanged("description")
				End If
			End Set
		End Property
		Private _description As String

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property earn_percentage As Decimal
			Get
				Return _earn_percentage
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				' Outside loading, values above the MaxValuePrecisionScale(16, 4) bound are
				' lowered to it; while _ddx._loading is set the value passes through unchanged.
				If value > MaxValuePrecisionScale(16, 4) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(16, 4)
				End If
				' The lower bound works the same way, so a value never ends up outside both limits
				' unless it was set during loading.
				If value < MinValuePrecisionScale(16, 4) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(16, 4)
				End If
				value = PropertyModify("earn_percentage", value)
				If (_earn_percentage <> value) Then _changed = True
				If _changed Then
					_earn_percentage = value
					PropertyHasChanged("earn_percentage")
				End If
			End Set
		End Property
		Private _earn_percentage As Decimal

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property earn_min_amount As Decimal
			Get
				Return _earn_min_amount
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				' Same clamping as earn_percentage, but against the (12, 2) bounds.
				If value > MaxValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
				End If
				If value < MinValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
				End If
				value = PropertyModify("earn_min_amount", value)
				If (_earn_min_amount <> value) Then _changed = True
				If _changed Then
					_earn_min_amount = value
					PropertyHasChanged("earn_min_amount")
				End If
			End Set
		End Property
		Private _earn_min_amount As Decimal

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property points_redeemable_level As Integer
			Get
				Return _points_redeemable_level
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False
				' Integer columns have no range check; only the hook can alter the value.
				value = PropertyModify("points_redeemable_level", value)
				If (_points_redeemable_level <> value) Then _changed = True
				If _changed Then
					_points_redeemable_level = value
					PropertyHasChanged("points_redeemable_level")
				End If
			End Set
		End Property
		Private _points_redeemable_level As Integer

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property points_per_rand As Decimal
			Get
				Return _points_per_rand
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				' Same (12, 2) clamping as earn_min_amount.
				If value > MaxValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
				End If
				If value < MinValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
				End If
				value = PropertyModify("points_per_rand", value)
				If (_points_per_rand <> value) Then _changed = True
				If _changed Then
					_points_per_rand = value
					PropertyHasChanged("points_per_rand")
				End If
			End Set
		End Property
		Private _points_per_rand As Decimal

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property front_image_watermark As Byte()
			Get
				Return _front_image_watermark
			End Get
			Set(ByVal value As Byte())
				Dim _changed As Boolean = False
				' Arrays compare by reference, so every assignment is treated as a change, even
				' one that reuses the same array.
				value = PropertyModify("front_image_watermark", value)
				_changed = True
				If _changed Then
					_front_image_watermark = value
					PropertyHasChanged("front_image_watermark")
				End If
			End Set
		End Property
		Private _front_image_watermark() As Byte

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property custom_layoutno As System.Nullable(Of Integer)
			Get
				Return _custom_layoutno
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				' Zero is stored as no value, so setting 0 clears the key while 5 is kept; a value
				' that is already Nothing is unaffected by this test.
				If (value = 0) Then value = New System.Nullable(Of Integer)
				Dim _changed As Boolean = False
				value = PropertyModify("custom_layoutno", value)
				If Not value.HasValue Then
					If Not _custom_layoutno Is Nothing Then _changed = True
				Else
					' Equals compares the held integers, so a value equal to the stored one raises
					' no change.
					If Not value.Equals(_custom_layoutno) Then _changed = True
				End If
				If _changed Then
					' The existence lookup runs only with a data context, a non-null value,
					' outside loading and with __checkForeignExists on; a missing layout throws
					' before any field is touched.
					If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And Me.__checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Report_Custom_Layout)(value) Then
						Throw New DatabaseNotFoundException(String.Format("C_REPORT_CUSTOM_LAYOUT #{0} Does Not Exist In Database [Db_Loyaltycard_Type]", value))
					End If
					' The cached object belongs to the old key, so dropping it makes the next
					' Custom_Layout read fetch the row for the new key.
					_Custom_Layout = Nothing
					_custom_layoutno = value
					PropertyHasChanged("custom_layoutno")
				End If
			End Set
		End Property
		Private _custom_layoutno As System.Nullable(Of Integer)

		<System.Runtime.Serialization.IgnoreDataMember()> _
		<Newtonsoft.Json.JsonIgnore()> _
		<System.ComponentModel.Browsable(True)> _
		Public Overridable ReadOnly Property Custom_Layout As melredor.Common.C_Report_Custom_Layout
			Get
				' A null key returns Nothing without touching the data context.
				If Not _custom_layoutno.HasValue Then Return Nothing
				If _Custom_Layout Is Nothing Then
					' With __AutoLoad on, the first read fetches the layout uncached; otherwise
					' callers must call loadCustom_Layout before reading, or this throws.
					If __AutoLoad Then
						' If _ddx is Nothing, loadCustom_Layout returns quietly under __AutoLoad,
						' so the getter then returns Nothing even though a key is set.
						loadCustom_Layout(False, False)
					Else
						Throw New System.Exception("Attempted to access Custom_Layout before calling loadCustom_Layout [C_REPORT_CUSTOM_LAYOUT]")
					End If
				End If
				Return _Custom_Layout
			End Get
		End Property
		Private _Custom_Layout As melredor.Common.C_Report_Custom_Layout = Nothing

		''' <summary>
		''' Foreign Key: custom_layoutno, PrimaryKey = custom_layoutno [int] <br/>
		''' </summary>
		Public ReadOnly Property custom_layoutno_NiceID As String
			Get
				' A null key gives Nothing rather than an empty string; key 12 gives "12".
				If Not custom_layoutno.HasValue Then Return Nothing
				Return custom_layoutno.ToString()
			End Get
		End Property


		Public Function isloadedCustom_Layout() As Boolean
			' Reports whether an object is cached, not whether a key is set.
			If (_Custom_Layout Is Nothing) Then Return False
			Return True
		End Function
		Public Sub unloadCustom_Layout()
			' Only the cached object is dropped; the key stays, so a later read or load fetches it
			' again.
			_Custom_Layout = Nothing
		End Sub
		''' <summary>
		''' Get 'Custom_Layout' [C_REPORT_CUSTOM_LAYOUT]
		''' </summary>
		Public Sub loadCustom_Layout(Optional reload As Boolean = False, Optional cached As Boolean = False)
			' Copied to a local so the checks and the load below all use the same context
			' reference.
			Dim ddx = _ddx
			If ddx Is Nothing Then 
				' With __AutoLoad the missing context is ignored so a property read does not fail;
				' an explicit call without auto-load throws.
				If __AutoLoad Then Return
				Throw New System.Exception("_ddx DataContext not set - loadCustom_Layout")
			End If
			' A null key always clears the cached object.
			If Not _custom_layoutno.HasValue Then
				_Custom_Layout = Nothing
			Else
				' Skips the fetch when the cached object already carries the current key and no
				' reload was asked for; reload True always fetches.
				If Not _Custom_Layout Is Nothing AndAlso Not reload AndAlso _Custom_Layout IsNot Nothing AndAlso _Custom_Layout.__primarykey = _custom_layoutno Then Return
				' cached selects LoadCached on the context instead of Load; both receive the
				' current key.
				If cached Then
					_Custom_Layout = ddx.LoadCached(Of melredor.Common.C_Report_Custom_Layout)(_custom_layoutno)
				Else
					_Custom_Layout = ddx.Load(Of melredor.Common.C_Report_Custom_Layout)(_custom_layoutno)
				End If
			End If
		End Sub
		''' <summary>
		''' set Custom_Layout
		''' </summary>
		Public Sub setCustom_Layout(ob As melredor.Common.C_Report_Custom_Layout)
			Dim _changed As Boolean
			' Custom_Layout is already loaded here, so reading it triggers no fetch; a different
			' instance marks a change.
			If isloadedCustom_Layout() Then
				If Not Custom_Layout Is ob Then _changed = True Else _changed = False
			Else
				_changed = True
			End If
			' The object is stored before the key is updated, and unlike the key setter this path
			' runs no PropertyModify, no zero rule and no existence check.
			_Custom_Layout = ob
			If ob Is Nothing Then
				' Passing Nothing clears the key; _changed keeps what the test above decided, so
				' with nothing cached it is always True.
				_custom_layoutno = Nothing
			Else
				' An object carrying the key already stored raises no notification, even when it
				' is a different instance: stored key 7 and ob key 7 leave _changed False.
				If _custom_layoutno.HasValue AndAlso _custom_layoutno = ob.__primarykey Then
					_changed = False
				Else
					' The object's key is converted with Convert.ToInt32, so a key that cannot
					' convert throws after the object was already stored.
					_custom_layoutno = System.Convert.ToInt32(ob.__primarykey)
					_changed = True
				End If
			End If
			' The notification names the key column, matching what the custom_layoutno setter
			' raises.
			If _changed Then
				PropertyHasChanged("custom_layoutno")
			End If
		End Sub

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property threshold_invoicecount As Integer
			Get
				Return _threshold_invoicecount
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False
				value = PropertyModify("threshold_invoicecount", value)
				' No range check; only the hook can alter the value.
				If (_threshold_invoicecount <> value) Then _changed = True
				If _changed Then
					_threshold_invoicecount = value
					PropertyHasChanged("threshold_invoicecount")
				End If
			End Set
		End Property
		Private _threshold_invoicecount As Integer

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property welcome_email_subject As String
			Get
				Return _welcome_email_subject
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				' Same 255-character truncation and forced change as cardname.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					_changed = True
				End If
				value = PropertyModify("welcome_email_subject", value)
				If value Is Nothing Then 
					If Not _welcome_email_subject Is Nothing Then _changed = True
				Else
					If Not value.Equals(_welcome_email_subject) Then _changed = True
				End If
				If _changed Then
					_welcome_email_subject = value
					PropertyHasChanged("welcome_email_subject")
				End If
			End Set
		End Property
		Private _welcome_email_subject As String

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property welcome_email_body_html As String
			Get
				Return _welcome_email_body_html
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				' Unlike the subject, the body columns have no length limit, so any length is
				' stored.
				value = PropertyModify("welcome_email_body_html", value)
				If value Is Nothing Then 
					If Not _welcome_email_body_html Is Nothing Then _changed = True
				Else
					If Not value.Equals(_welcome_email_body_html) Then _changed = True
				End If
				If _changed Then
					_welcome_email_body_html = value
					PropertyHasChanged("welcome_email_body_html")
				End If
			End Set
		End Property
		Private _welcome_email_body_html As String

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Overridable Property welcome_email_body_text As String
			Get
				Return _welcome_email_body_text
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				' Same comparison rules as the HTML body, with no truncation.
				value = PropertyModify("welcome_email_body_text", value)
				If value Is Nothing Then 
					If Not _welcome_email_body_text Is Nothing Then _changed = True
				Else
					If Not value.Equals(_welcome_email_body_text) Then _changed = True
				End If
				If _changed Then
					_welcome_email_body_text = value
					PropertyHasChanged("welcome_email_body_text")
				End If
			End Set
		End Property
		Private _welcome_email_body_text As String

#End Region

		''' <summary>
		''' Maps each field name to its CLR type for SanitizeDictionary; a new column must be added
		''' here as well as in the three row methods below.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim flds As New Dictionary(Of String, Type)(13)
			flds("loyaltycard_typeno") = GetType(Integer)
			flds("cardname") = GetType(String)
			flds("description") = GetType(String)
			flds("earn_percentage") = GetType(Decimal)
			flds("earn_min_amount") = GetType(Decimal)
			flds("points_redeemable_level") = GetType(Integer)
			flds("points_per_rand") = GetType(Decimal)
			flds("front_image_watermark") = GetType(Byte())
			flds("custom_layoutno") = GetType(System.Nullable(Of Integer))
			' The navigation property is listed under its own name with the key's nullable Integer
			' type.
			flds("Custom_Layout") = GetType(System.Nullable(Of Integer)) 'foreign-key
			flds("threshold_invoicecount") = GetType(Integer)
			flds("welcome_email_subject") = GetType(String)
			flds("welcome_email_body_html") = GetType(String)
			flds("welcome_email_body_text") = GetType(String)
			Return flds
		End Function
		Public Shared Function _SanitizeDictionary( ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			' Builds a fresh field map on every call and hands it to the base SanitizeDictionary.
			Return SanitizeDictionary( _Fields(), dict )
		End Function

		Public Overrides Sub _FromDictionary( ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			' Without sanitizing, each value is cast with CType as it stands, so a value of the
			' wrong type throws part way through, leaving earlier fields already set.
			If sanitize Then dict = _SanitizeDictionary(dict)
			Dim obj As Object = Nothing
			' Writes backing fields directly: no truncation, clamping, PropertyModify or
			' notification, and a cached Custom_Layout is kept. Absent keys leave fields
			' untouched, and DBNull sets Integer and Decimal fields to 0.
			If dict.TryGetValue("loyaltycard_typeno", obj) Then If obj Is DBNull.Value Then Me._loyaltycard_typeno = Nothing  Else Me._loyaltycard_typeno = CType(obj, Integer)
			If dict.TryGetValue("cardname", obj) Then If obj Is DBNull.Value Then Me._cardname = Nothing  Else Me._cardname = CType(obj, String)
			If dict.TryGetValue("description", obj) Then If obj Is DBNull.Value Then Me._description = Nothing  Else Me._description = CType(obj, String)
			If dict.TryGetValue("earn_percentage", obj) Then If obj Is DBNull.Value Then Me._earn_percentage = Nothing  Else Me._earn_percentage = CType(obj, Decimal)
			If dict.TryGetValue("earn_min_amount", obj) Then If obj Is DBNull.Value Then Me._earn_min_amount = Nothing  Else Me._earn_min_amount = CType(obj, Decimal)
			If dict.TryGetValue("points_redeemable_level", obj) Then If obj Is DBNull.Value Then Me._points_redeemable_level = Nothing  Else Me._points_redeemable_level = CType(obj, Integer)
			If dict.TryGetValue("points_per_rand", obj) Then If obj Is DBNull.Value Then Me._points_per_rand = Nothing  Else Me._points_per_rand = CType(obj, Decimal)
			If dict.TryGetValue("front_image_watermark", obj) Then If obj Is DBNull.Value Then Me._front_image_watermark = Nothing  Else Me._front_image_watermark = CType(obj, Byte())
			' DBNull here gives a key with no value rather than 0, since the field is nullable.
			If dict.TryGetValue("custom_layoutno", obj) Then If obj Is DBNull.Value Then Me._custom_layoutno = Nothing Else Me._custom_layoutno = CType(obj, System.Nullable(Of Integer))
			If dict.TryGetValue("threshold_invoicecount", obj) Then If obj Is DBNull.Value Then Me._threshold_invoicecount = Nothing  Else Me._threshold_invoicecount = CType(obj, Integer)
			If dict.TryGetValue("welcome_email_subject", obj) Then If obj Is DBNull.Value Then Me._welcome_email_subject = Nothing  Else Me._welcome_email_subject = CType(obj, String)
			If dict.TryGetValue("welcome_email_body_html", obj) Then If obj Is DBNull.Value Then Me._welcome_email_body_html = Nothing  Else Me._welcome_email_body_html = CType(obj, String)
			If dict.TryGetValue("welcome_email_body_text", obj) Then If obj Is DBNull.Value Then Me._welcome_email_body_text = Nothing  Else Me._welcome_email_body_text = CType(obj, String)
		End Sub

		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			' Holds every column field but not the Custom_Layout object; nulls come out as
			' Nothing, not DBNull.
			Dim dict As New Dictionary(Of String, Object)(13)
			dict("loyaltycard_typeno") = Me._loyaltycard_typeno
			dict("cardname") = Me._cardname
			dict("description") = Me._description
			dict("earn_percentage") = Me._earn_percentage
			dict("earn_min_amount") = Me._earn_min_amount
			dict("points_redeemable_level") = Me._points_redeemable_level
			dict("points_per_rand") = Me._points_per_rand
			dict("front_image_watermark") = Me._front_image_watermark
			dict("custom_layoutno") = Me._custom_layoutno
			dict("threshold_invoicecount") = Me._threshold_invoicecount
			dict("welcome_email_subject") = Me._welcome_email_subject
			dict("welcome_email_body_html") = Me._welcome_email_body_html
			dict("welcome_email_body_text") = Me._welcome_email_body_text
			Return dict
		End Function

		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			' colidx maps column names to reader ordinals; columns missing from it are skipped, so
			' a partial select loads only the columns it returns.
			Dim i As Integer = 0
			If colidx.TryGetValue("loyaltycard_typeno", i) Then If reader.IsDbNull(i) Then Me._loyaltycard_typeno = Nothing Else Me._loyaltycard_typeno = reader.GetInt32(i)
			If colidx.TryGetValue("cardname", i) Then If reader.IsDbNull(i) Then Me._cardname = Nothing Else Me._cardname = reader.GetString(i)
			If colidx.TryGetValue("description", i) Then If reader.IsDbNull(i) Then Me._description = Nothing Else Me._description = reader.GetString(i)
			' Only the upper bound is applied when reading: a stored value above it is lowered,
			' while values below the lower bound are kept.
			If colidx.TryGetValue("earn_percentage", i) Then If reader.IsDbNull(i) Then Me._earn_percentage = Nothing Else Me._earn_percentage = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(16, 4))
			If colidx.TryGetValue("earn_min_amount", i) Then If reader.IsDbNull(i) Then Me._earn_min_amount = Nothing Else Me._earn_min_amount = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
			If colidx.TryGetValue("points_redeemable_level", i) Then If reader.IsDbNull(i) Then Me._points_redeemable_level = Nothing Else Me._points_redeemable_level = reader.GetInt32(i)
			If colidx.TryGetValue("points_per_rand", i) Then If reader.IsDbNull(i) Then Me._points_per_rand = Nothing Else Me._points_per_rand = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
			' GetValue returns an Object that is converted to a Byte array on assignment.
			If colidx.TryGetValue("front_image_watermark", i) Then If reader.IsDbNull(i) Then Me._front_image_watermark = Nothing Else Me._front_image_watermark = reader.GetValue(i)
			' A database NULL gives a key with no value, while a non-null value is stored as read,
			' so 0 stays 0 here, unlike in the setter.
			If colidx.TryGetValue("custom_layoutno", i) Then If reader.IsDbNull(i) Then Me._custom_layoutno = Nothing Else Me._custom_layoutno = reader.GetInt32(i)
			If colidx.TryGetValue("threshold_invoicecount", i) Then If reader.IsDbNull(i) Then Me._threshold_invoicecount = Nothing Else Me._threshold_invoicecount = reader.GetInt32(i)
			If colidx.TryGetValue("welcome_email_subject", i) Then If reader.IsDbNull(i) Then Me._welcome_email_subject = Nothing Else Me._welcome_email_subject = reader.GetString(i)
			If colidx.TryGetValue("welcome_email_body_html", i) Then If reader.IsDbNull(i) Then Me._welcome_email_body_html = Nothing Else Me._welcome_email_body_html = reader.GetString(i)
			If colidx.TryGetValue("welcome_email_body_text", i) Then If reader.IsDbNull(i) Then Me._welcome_email_body_text = Nothing Else Me._welcome_email_body_text = reader.GetString(i)
		End Sub
	End Class
End Namespace
