' Holds one customer record's column values and lazily loaded references, with every setter
' following one pipeline: adjust the incoming value, pass it through PropertyModify, compare it
' with the backing field, and only on a difference store it and call PropertyHasChanged. Text
' columns are cut to a fixed length before that pipeline, and loyaltycard_points is clamped to a
' range. The two nullable integer keys, edit_userno and loyaltycard_typeno, map 0 to Nothing. They
' can also verify through _ddx that the referenced row exists, and they clear a cached related
' object so it is fetched again. Each cached object is read through a property that can load on
' demand when __AutoLoad is set, and otherwise needs its load method to run first. Load methods
' need _ddx to be attached, and set methods replace the object and the key together.
Imports melredor.DD.Employee
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Customer
Partial Public Class Dbmaster
    Inherits DDbase

#Region "Variables"
#End Region
#Region "Properties"
    ''' <summary>
    ''' The 20-character cap here is narrower than the 255 used by every other text column on this
    ''' class; changing it should match the width of the stored column.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property vatregistration() As String
        Get
            Return _vatregistration
        End Get
        Set(value As String)
            Dim ischanged As Boolean = False
            ' Truncation alone marks the value as changed, so a 25-character input whose first 20
            ' characters already equal the stored value still stores it and raises the
            ' notification.
            If value IsNot Nothing AndAlso value.Length > 20 Then
                value = value.Substring(0, 20)
                ischanged = True
            End If
            ' PropertyModify receives the already truncated text and its return value replaces it;
            ' that result is not truncated again, so whatever it returns is what gets compared and
            ' stored.
            value = PropertyModify("vatregistration", value)
            If value Is Nothing Then
                If _vatregistration IsNot Nothing Then ischanged = True
            Else
                ' String.Equals is an ordinal, case-sensitive comparison, so "ab12" replacing
                ' "AB12" counts as a change, while assigning the identical string again skips the
                ' store and the notification.
                If Not value.Equals(_vatregistration) Then ischanged = True
            End If
            If ischanged Then
                _vatregistration = value
                PropertyHasChanged("vatregistration")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Boolean setters compare with &lt;&gt; after PropertyModify, so assigning the current value
    ''' is a no-op that raises no PropertyHasChanged call; has_dtorder and scandtorder below work
    ''' the same way.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property workshopclient() As Boolean
        Get
            Return _workshopclient
        End Get
        Set(value As Boolean)
            Dim ischanged As Boolean = False
            value = PropertyModify("workshopclient", value)
            If _workshopclient <> value Then ischanged = True
            If ischanged Then
                _workshopclient = value
                PropertyHasChanged("workshopclient")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property has_dtorder() As Boolean
        Get
            Return _has_dtorder
        End Get
        Set(value As Boolean)
            Dim ischanged As Boolean = False
            value = PropertyModify("has_dtorder", value)
            If _has_dtorder <> value Then ischanged = True
            If ischanged Then
                _has_dtorder = value
                PropertyHasChanged("has_dtorder")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property scandtorder() As Boolean
        Get
            Return _scandtorder
        End Get
        Set(value As Boolean)
            Dim ischanged As Boolean = False
            value = PropertyModify("scandtorder", value)
            If _scandtorder <> value Then ischanged = True
            If ischanged Then
                _scandtorder = value
                PropertyHasChanged("scandtorder")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Foreign key to an Employees row; the setter and setEdit_User keep this key and the cached
    ''' _Edit_User object consistent with each other.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property edit_userno() As Integer?
        Get
            Return _edit_userno
        End Get
        Set(value As Integer?)
            ' Zero is treated as "no reference" and stored as Nothing. A Nothing input stays
            ' Nothing, because the lifted comparison with 0 yields Nothing, which If treats as
            ' False.
            If value = 0 Then value = Nothing
            Dim ischanged As Boolean = False
            value = PropertyModify("edit_userno", value)
            If value Is Nothing Then
                If _edit_userno IsNot Nothing Then ischanged = True
            Else
                ' Nullable Equals compares the underlying integers, so 5 against a stored Nothing,
                ' or 5 against 6, counts as a change, while 5 against 5 does not.
                If Not value.Equals(_edit_userno) Then ischanged = True
            End If
            If ischanged Then
                ' The existence check runs only when a context is attached, the value is not
                ' Nothing, _ddx._Loading is False and __CheckForeignExists is True. Setting 42
                ' with no such Employees row throws "EMPLOYEES #42 Does Not Exist In Database
                ' [Dbmaster]" before any field is written, leaving key and cache unchanged.
                If _ddx IsNot Nothing Then If value IsNot Nothing AndAlso (Not _ddx._Loading And __CheckForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Dbmaster]", value))
                ' Dropping the cached employee makes the next Edit_User read or loadEdit_User call
                ' fetch the row matching the new key instead of returning the old one.
                _Edit_User = Nothing
                _edit_userno = value
                PropertyHasChanged("edit_userno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept out of JSON and data-contract serialization, so only edit_userno travels with the
    ''' record; a deserialized copy has no cached employee until it is loaded again.
    ''' </summary>
    <JsonIgnore()> _
    <System.ComponentModel.Browsable(True), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Edit_User() As Global.melredor.Employee.Employees
        Get
            ' With no key the getter returns Nothing without touching the context, even when
            ' __AutoLoad is off.
            If _edit_userno Is Nothing Then Return Nothing
            If _Edit_User Is Nothing Then
                ' With __AutoLoad set, a missing context makes loadEdit_User exit quietly, so this
                ' getter can return Nothing even though edit_userno holds a value.
                If __AutoLoad Then
                    loadEdit_User()
                Else
                    Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                End If
            End If
            Return _Edit_User
        End Get
    End Property
    ''' <summary>
    ''' Gives the key as text, for example 17 becomes "17", and Nothing when no employee is
    ''' referenced.
    ''' </summary>
    Public ReadOnly Property edit_userno_NiceID() As String
        Get
            If edit_userno Is Nothing Then Return Nothing
            Return edit_userno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached; it does not check that the object's key matches
    ''' edit_userno.
    ''' </summary>
    Public Function isloadedEdit_User() As Boolean
        If _Edit_User Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadEdit_User()
        _Edit_User = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fetch even when a matching object is cached, and cached chooses
    ''' ddx.LoadCached over ddx.Load for that fetch.
    ''' </summary>
    Public Sub loadEdit_User(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        ' The context is read once into a local; without it the method either returns silently
        ' under __AutoLoad or throws, and the cache is left as it was in both cases.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEdit_User")
            End If
        End If
        ' A cleared key also clears any cached employee, so the cache cannot point at a row the
        ' key no longer references.
        If _edit_userno Is Nothing Then
            _Edit_User = Nothing
        Else
            ' A fetch happens when nothing is cached, when reload is requested, or when the cached
            ' object's __primarykey differs from edit_userno; otherwise the existing object is
            ' kept.
            If _Edit_User Is Nothing OrElse reload OrElse _Edit_User.__primarykey <> _edit_userno Then
                If cached Then
                    _Edit_User = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_edit_userno)
                Else
                    _Edit_User = ddx.Load(Of Global.melredor.Employee.Employees)(_edit_userno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Bypasses PropertyModify and the existence check. It stores the given object directly and
    ''' derives edit_userno from its __primarykey, raising the change notification under the key's
    ''' name.
    ''' </summary>
    Public Sub setEdit_User(ob As Global.melredor.Employee.Employees)
        Dim ischanged As Boolean
        If isloadedEdit_User() Then
            ' The getter is safe to call here because isloadedEdit_User has just confirmed a
            ' cached object, so no load is triggered; the starting flag is reference inequality
            ' with that object.
            If Edit_User IsNot ob Then ischanged = True Else ischanged = False
        Else
            ischanged = True
        End If
        ' The cache is replaced before the key is derived, so it always ends up holding ob, even
        ' in the branch that reports no change.
        _Edit_User = ob
        ' Passing Nothing clears the key and keeps the earlier flag. If nothing was cached, the
        ' flag is True, so the notification fires even when the key was already Nothing.
        If ob Is Nothing Then
            _edit_userno = Nothing
        ElseIf _edit_userno IsNot Nothing AndAlso _edit_userno = ob.__primarykey Then
            ischanged = False
        Else
            ' Convert.ToInt32 turns the object's key into the stored integer; a key of 9 replacing
            ' 7 sets edit_userno to 9 and raises the notification.
            _edit_userno = Convert.ToInt32(ob.__primarykey)
            ischanged = True
        End If
        If ischanged Then PropertyHasChanged("edit_userno")
    End Sub
    ''' <summary>
    ''' The date is stored exactly as given, with no rounding or kind conversion. Nullable DateTime
    ''' equality compares ticks only, so the same instant with a different DateTimeKind counts as
    ''' unchanged.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property edit_date() As DateTime?
        Get
            Return _edit_date
        End Get
        Set(value As DateTime?)
            Dim ischanged As Boolean = False
            value = PropertyModify("edit_date", value)
            If value Is Nothing Then
                If _edit_date IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_edit_date) Then ischanged = True
            End If
            If ischanged Then
                _edit_date = value
                PropertyHasChanged("edit_date")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property identitynumber() As String
        Get
            Return _identitynumber
        End Get
        Set(value As String)
            Dim ischanged As Boolean = False
            ' Identity numbers are capped at 255 characters; as with every truncating setter here,
            ' the cut itself forces a store and a notification.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                ischanged = True
            End If
            value = PropertyModify("identitynumber", value)
            If value Is Nothing Then
                If _identitynumber IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_identitynumber) Then ischanged = True
            End If
            If ischanged Then
                _identitynumber = value
                PropertyHasChanged("identitynumber")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the foreign keys, the custom integers store 0 as a real value and apply no range
    ''' limit; custom_int_2 to custom_int_4 repeat this setter exactly.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_int_1() As Integer
        Get
            Return _custom_int_1
        End Get
        Set(value As Integer)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_int_1", value)
            If _custom_int_1 <> value Then ischanged = True
            If ischanged Then
                _custom_int_1 = value
                PropertyHasChanged("custom_int_1")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_int_2() As Integer
        Get
            Return _custom_int_2
        End Get
        Set(value As Integer)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_int_2", value)
            If _custom_int_2 <> value Then ischanged = True
            If ischanged Then
                _custom_int_2 = value
                PropertyHasChanged("custom_int_2")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_int_3() As Integer
        Get
            Return _custom_int_3
        End Get
        Set(value As Integer)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_int_3", value)
            If _custom_int_3 <> value Then ischanged = True
            If ischanged Then
                _custom_int_3 = value
                PropertyHasChanged("custom_int_3")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_int_4() As Integer
        Get
            Return _custom_int_4
        End Get
        Set(value As Integer)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_int_4", value)
            If _custom_int_4 <> value Then ischanged = True
            If ischanged Then
                _custom_int_4 = value
                PropertyHasChanged("custom_int_4")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The custom dates follow the edit_date rules: Nothing clears the value, and equal ticks raise
    ''' no notification.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_date_1() As DateTime?
        Get
            Return _custom_date_1
        End Get
        Set(value As DateTime?)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_date_1", value)
            If value Is Nothing Then
                If _custom_date_1 IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_custom_date_1) Then ischanged = True
            End If
            If ischanged Then
                _custom_date_1 = value
                PropertyHasChanged("custom_date_1")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_date_2() As DateTime?
        Get
            Return _custom_date_2
        End Get
        Set(value As DateTime?)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_date_2", value)
            If value Is Nothing Then
                If _custom_date_2 IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_custom_date_2) Then ischanged = True
            End If
            If ischanged Then
                _custom_date_2 = value
                PropertyHasChanged("custom_date_2")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_date_3() As DateTime?
        Get
            Return _custom_date_3
        End Get
        Set(value As DateTime?)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_date_3", value)
            If value Is Nothing Then
                If _custom_date_3 IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_custom_date_3) Then ischanged = True
            End If
            If ischanged Then
                _custom_date_3 = value
                PropertyHasChanged("custom_date_3")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_date_4() As DateTime?
        Get
            Return _custom_date_4
        End Get
        Set(value As DateTime?)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_date_4", value)
            If value Is Nothing Then
                If _custom_date_4 IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_custom_date_4) Then ischanged = True
            End If
            If ischanged Then
                _custom_date_4 = value
                PropertyHasChanged("custom_date_4")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Capped at 255 characters like the other free-text columns; the value is stored as given
    ''' beyond that, with no trimming or case change.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property loyaltycard_number() As String
        Get
            Return _loyaltycard_number
        End Get
        Set(value As String)
            Dim ischanged As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                ischanged = True
            End If
            value = PropertyModify("loyaltycard_number", value)
            If value Is Nothing Then
                If _loyaltycard_number IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_loyaltycard_number) Then ischanged = True
            End If
            If ischanged Then
                _loyaltycard_number = value
                PropertyHasChanged("loyaltycard_number")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Foreign key to a Db_Loyaltycard_Type row. It keeps the same rules as edit_userno: 0 becomes
    ''' Nothing, existence is checked under the same conditions, and a change clears the cached
    ''' _Loyaltycard_Type.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property loyaltycard_typeno() As Integer?
        Get
            Return _loyaltycard_typeno
        End Get
        Set(value As Integer?)
            If value = 0 Then value = Nothing
            Dim ischanged As Boolean = False
            value = PropertyModify("loyaltycard_typeno", value)
            If value Is Nothing Then
                If _loyaltycard_typeno IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_loyaltycard_typeno) Then ischanged = True
            End If
            If ischanged Then
                ' A missing type row throws DatabaseNotFoundException naming DB_LOYALTYCARD_TYPE
                ' and the requested number, before the key or the cache is touched.
                If _ddx IsNot Nothing Then If value IsNot Nothing AndAlso (Not _ddx._Loading And __CheckForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Db_Loyaltycard_Type)(value) Then Throw New DatabaseNotFoundException(String.Format("DB_LOYALTYCARD_TYPE #{0} Does Not Exist In Database [Dbmaster]", value))
                _Loyaltycard_Type = Nothing
                _loyaltycard_typeno = value
                PropertyHasChanged("loyaltycard_typeno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Serialization skips this object, so only loyaltycard_typeno is carried. Reading it without
    ''' __AutoLoad before loadLoyaltycard_Type has run throws, unless the key is Nothing.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Loyaltycard_Type() As Global.melredor.Customer.Db_Loyaltycard_Type
        Get
            If _loyaltycard_typeno Is Nothing Then Return Nothing
            If _Loyaltycard_Type Is Nothing Then
                If __AutoLoad Then
                    loadLoyaltycard_Type()
                Else
                    Throw New Exception("Attempted to access Loyaltycard_Type before calling loadLoyaltycard_Type [DB_LOYALTYCARD_TYPE]")
                End If
            End If
            Return _Loyaltycard_Type
        End Get
    End Property
    Public ReadOnly Property loyaltycard_typeno_NiceID() As String
        Get
            If loyaltycard_typeno Is Nothing Then Return Nothing
            Return loyaltycard_typeno.ToString()
        End Get
    End Property

    Public Function isloadedLoyaltycard_Type() As Boolean
        If _Loyaltycard_Type Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadLoyaltycard_Type()
        _Loyaltycard_Type = Nothing
    End Sub
    Public Sub loadLoyaltycard_Type(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadLoyaltycard_Type")
            End If
        End If
        If _loyaltycard_typeno Is Nothing Then
            _Loyaltycard_Type = Nothing
        Else
            ' Fetches again only when nothing is cached, reload is set, or the cached type's
            ' __primarykey no longer equals loyaltycard_typeno; cached picks LoadCached over Load.
            If _Loyaltycard_Type Is Nothing OrElse reload OrElse _Loyaltycard_Type.__primarykey <> _loyaltycard_typeno Then
                If cached Then
                    _Loyaltycard_Type = ddx.LoadCached(Of Global.melredor.Customer.Db_Loyaltycard_Type)(_loyaltycard_typeno)
                Else
                    _Loyaltycard_Type = ddx.Load(Of Global.melredor.Customer.Db_Loyaltycard_Type)(_loyaltycard_typeno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same contract as setEdit_User: it skips validation, keeps cache and key together, and
    ''' reports a change only when the derived key differs or a Nothing assignment follows an empty
    ''' or different cache.
    ''' </summary>
    Public Sub setLoyaltycard_Type(ob As Global.melredor.Customer.Db_Loyaltycard_Type)
        Dim ischanged As Boolean
        If isloadedLoyaltycard_Type() Then
            If Loyaltycard_Type IsNot ob Then ischanged = True Else ischanged = False
        Else
            ischanged = True
        End If
        _Loyaltycard_Type = ob
        If ob Is Nothing Then
            _loyaltycard_typeno = Nothing
        ElseIf _loyaltycard_typeno IsNot Nothing AndAlso _loyaltycard_typeno = ob.__primarykey Then
            ischanged = False
        Else
            _loyaltycard_typeno = Convert.ToInt32(ob.__primarykey)
            ischanged = True
        End If
        If ischanged Then PropertyHasChanged("loyaltycard_typeno")
    End Sub
    ''' <summary>
    ''' Holds a decimal whose bounds come from Main.MaxValuePrecisionScale(12, 2) and
    ''' Main.MinValuePrecisionScale(12, 2). Values are clamped to those bounds but not rounded to
    ''' any number of decimal places.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property loyaltycard_points() As Decimal
        Get
            Return _loyaltycard_points
        End Get
        Set(value As Decimal)
            Dim ischanged As Boolean = False
            ' Clamping is skipped while an attached context is loading, so values read during a
            ' load are kept as they are. Assignments made outside a load, or with no context at
            ' all, are pulled to the nearest bound.
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._Loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._Loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("loyaltycard_points", value)
            If _loyaltycard_points <> value Then ischanged = True
            If ischanged Then
                _loyaltycard_points = value
                PropertyHasChanged("loyaltycard_points")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The image flags are plain booleans with no link to stored image data in this class;
    ''' has_image_loyaltycard_signiture below follows the same pattern.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property has_image_loyaltycard_holder() As Boolean
        Get
            Return _has_image_loyaltycard_holder
        End Get
        Set(value As Boolean)
            Dim ischanged As Boolean = False
            value = PropertyModify("has_image_loyaltycard_holder", value)
            If _has_image_loyaltycard_holder <> value Then ischanged = True
            If ischanged Then
                _has_image_loyaltycard_holder = value
                PropertyHasChanged("has_image_loyaltycard_holder")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property has_image_loyaltycard_signiture() As Boolean
        Get
            Return _has_image_loyaltycard_signiture
        End Get
        Set(value As Boolean)
            Dim ischanged As Boolean = False
            value = PropertyModify("has_image_loyaltycard_signiture", value)
            If _has_image_loyaltycard_signiture <> value Then ischanged = True
            If ischanged Then
                _has_image_loyaltycard_signiture = value
                PropertyHasChanged("has_image_loyaltycard_signiture")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The four custom strings share the 255-character cap and the ordinal comparison rules of the
    ''' other text setters.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_str_1() As String
        Get
            Return _custom_str_1
        End Get
        Set(value As String)
            Dim ischanged As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                ischanged = True
            End If
            value = PropertyModify("custom_str_1", value)
            If value Is Nothing Then
                If _custom_str_1 IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_custom_str_1) Then ischanged = True
            End If
            If ischanged Then
                _custom_str_1 = value
                PropertyHasChanged("custom_str_1")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_str_2() As String
        Get
            Return _custom_str_2
        End Get
        Set(value As String)
            Dim ischanged As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                ischanged = True
            End If
            value = PropertyModify("custom_str_2", value)
            If value Is Nothing Then
                If _custom_str_2 IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_custom_str_2) Then ischanged = True
            End If
            If ischanged Then
                _custom_str_2 = value
                PropertyHasChanged("custom_str_2")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_str_3() As String
        Get
            Return _custom_str_3
        End Get
        Set(value As String)
            Dim ischanged As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                ischanged = True
            End If
            value = PropertyModify("custom_str_3", value)
            If value Is Nothing Then
                If _custom_str_3 IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_custom_str_3) Then ischanged = True
            End If
            If ischanged Then
                _custom_str_3 = value
                PropertyHasChanged("custom_str_3")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_str_4() As String
        Get
            Return _custom_str_4
        End Get
        Set(value As String)
            Dim ischanged As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                ischanged = True
            End If
            value = PropertyModify("custom_str_4", value)
            If value Is Nothing Then
                If _custom_str_4 IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_custom_str_4) Then ischanged = True
            End If
            If ischanged Then
                _custom_str_4 = value
                PropertyHasChanged("custom_str_4")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The custom booleans raise PropertyHasChanged only when the value returned by PropertyModify
    ''' differs from the stored flag.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_bool_1() As Boolean
        Get
            Return _custom_bool_1
        End Get
        Set(value As Boolean)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_bool_1", value)
            If _custom_bool_1 <> value Then ischanged = True
            If ischanged Then
                _custom_bool_1 = value
                PropertyHasChanged("custom_bool_1")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_bool_2() As Boolean
        Get
            Return _custom_bool_2
        End Get
        Set(value As Boolean)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_bool_2", value)
            If _custom_bool_2 <> value Then ischanged = True
            If ischanged Then
                _custom_bool_2 = value
                PropertyHasChanged("custom_bool_2")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_bool_3() As Boolean
        Get
            Return _custom_bool_3
        End Get
        Set(value As Boolean)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_bool_3", value)
            If _custom_bool_3 <> value Then ischanged = True
            If ischanged Then
                _custom_bool_3 = value
                PropertyHasChanged("custom_bool_3")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_bool_4() As Boolean
        Get
            Return _custom_bool_4
        End Get
        Set(value As Boolean)
            Dim ischanged As Boolean = False
            value = PropertyModify("custom_bool_4", value)
            If _custom_bool_4 <> value Then ischanged = True
            If ischanged Then
                _custom_bool_4 = value
                PropertyHasChanged("custom_bool_4")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The web address is stored as free text up to 255 characters; nothing in this setter checks
    ''' its format.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property webaddress() As String
        Get
            Return _webaddress
        End Get
        Set(value As String)
            Dim ischanged As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                ischanged = True
            End If
            value = PropertyModify("webaddress", value)
            If value Is Nothing Then
                If _webaddress IsNot Nothing Then ischanged = True
            Else
                If Not value.Equals(_webaddress) Then ischanged = True
            End If
            If ischanged Then
                _webaddress = value
                PropertyHasChanged("webaddress")
            End If
        End Set
    End Property
#End Region
End Class
End Namespace
