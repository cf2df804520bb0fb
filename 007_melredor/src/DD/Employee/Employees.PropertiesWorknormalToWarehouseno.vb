' Holds the change-tracked column properties of the Employees entity. Each setter does the same
' steps: it may first bound or trim the value, passes it through PropertyModify, compares the
' result with the backing field, and only on a difference stores it and calls PropertyHasChanged.
' The three nullable id columns customer_conv_aboutno, designationno and warehouseno are each
' paired with a lazily loaded related object. Setting the id drops the cached object and may
' verify the record through _ddx; the object getter, the load/unload/set methods and the id keep
' the two in step. The shared state is _ddx with its _loading flag, __AutoLoad and
' __checkForeignExists; when __AutoLoad is False, the matching load method must run before the
' object property is read.
Imports System.Runtime.Serialization

Namespace DD.Employee
Partial Public Class Employees
    Inherits DDbase
    ''' <summary>
    ''' Decimal column held to the bounds MaxValuePrecisionScale and MinValuePrecisionScale give for
    ''' precision 11, scale 2, applied before PropertyModify and the change check.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property worknormal() As Decimal
        Get
            Return _worknormal
        End Get
        Set(ByVal value As Decimal)
            Dim upd As Boolean = False

            ' The bound is applied only when there is no context or the context is not loading, so
            ' a value read in while _ddx._loading is True is stored as-is even when it is out of
            ' range.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MaxValuePrecisionScale(11, 2)
                End If
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MinValuePrecisionScale(11, 2)
                End If
            End If
            ' The compare and store below use what PropertyModify returns, not the caller's value,
            ' so a substitution made there is what gets tracked.
            value = PropertyModify("worknormal", value)
            ' Equal values leave upd False, so assigning 8.00 when the field already holds 8.00
            ' stores nothing and raises no PropertyHasChanged.
            If _worknormal <> value Then
                upd = True
            End If


            If upd = True Then
                _worknormal = value
                PropertyHasChanged("worknormal")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Saturday counterpart of worknormal with the same precision 11, scale 2 bounds and the same
    ''' skip while loading.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property worksaturday() As Decimal
        Get
            Return _worksaturday
        End Get
        Set(ByVal value As Decimal)
            Dim upd As Boolean = False

            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MaxValuePrecisionScale(11, 2)
                End If
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MinValuePrecisionScale(11, 2)
                End If
            End If
            value = PropertyModify("worksaturday", value)
            If _worksaturday <> value Then
                upd = True
            End If


            If upd = True Then
                _worksaturday = value
                PropertyHasChanged("worksaturday")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sunday counterpart of worknormal with identical bounds and loading rule.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property worksunday() As Decimal
        Get
            Return _worksunday
        End Get
        Set(ByVal value As Decimal)
            Dim upd As Boolean = False

            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MaxValuePrecisionScale(11, 2)
                End If
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MinValuePrecisionScale(11, 2)
                End If
            End If
            value = PropertyModify("worksunday", value)
            If _worksunday <> value Then
                upd = True
            End If


            If upd = True Then
                _worksunday = value
                PropertyHasChanged("worksunday")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Boolean flag with no range or normalisation step; a change is detected only by comparing
    ''' with the stored flag after PropertyModify.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_open_atlogin_invoice() As Boolean
        Get
            Return _is_open_atlogin_invoice
        End Get
        Set(ByVal value As Boolean)
            Dim upd As Boolean = False


            value = PropertyModify("is_open_atlogin_invoice", value)
            If _is_open_atlogin_invoice <> value Then
                upd = True
            End If


            If upd = True Then
                _is_open_atlogin_invoice = value
                PropertyHasChanged("is_open_atlogin_invoice")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same plain boolean pattern as is_open_atlogin_invoice, tracked independently of it.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_open_atlogin_invoice_only() As Boolean
        Get
            Return _is_open_atlogin_invoice_only
        End Get
        Set(ByVal value As Boolean)
            Dim upd As Boolean = False


            value = PropertyModify("is_open_atlogin_invoice_only", value)
            If _is_open_atlogin_invoice_only <> value Then
                upd = True
            End If


            If upd = True Then
                _is_open_atlogin_invoice_only = value
                PropertyHasChanged("is_open_atlogin_invoice_only")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable id of a Dbconvabout record; 0 and Nothing both mean no record, and a real change
    ''' can trigger an existence check and clears the cached Customer_Conv_About.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property customer_conv_aboutno() As Nullable(Of Integer)
        Get
            Return _customer_conv_aboutno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim upd As Boolean = False
            ' With a null value the comparison yields Nothing, which If treats as False, so
            ' Nothing passes through; only an explicit 0 is turned into Nothing.
            If value = 0 Then
                value = Nothing
            End If

            value = PropertyModify("customer_conv_aboutno", value)
            ' Null and non-null are handled apart so that Nothing vs Nothing counts as unchanged
            ' while 5 vs Nothing, or Nothing vs 5, counts as a change.
            If value Is Nothing Then
                If _customer_conv_aboutno IsNot Nothing Then upd = True
            Else
                If value.Equals(_customer_conv_aboutno) = False Then upd = True
            End If

            If upd = True Then
                ' The lookup runs only with a context, a non-null new id, the context not loading
                ' and __checkForeignExists True; clearing the id or loading from storage never
                ' queries the database.
                If Not _ddx Is Nothing AndAlso (Not value Is Nothing) AndAlso _ddx._loading = False And __checkForeignExists = True Then
                    ' Throwing here happens before any field is touched, so a missing record
                    ' leaves the old id and cached object in place.
                    If Not _ddx.Exists(Of Global.melredor.Customer.Dbconvabout)(value) Then Throw New DatabaseNotFoundException(String.Format("DBCONVABOUT #{0} Does Not Exist In Database [Employees]", value))
                End If


                ' The cached object is dropped first so the next read of Customer_Conv_About
                ' fetches the record for the new id instead of returning one for the old id.
                _Customer_Conv_About = Nothing
                _customer_conv_aboutno = value
                PropertyHasChanged("customer_conv_aboutno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Navigation to the related Dbconvabout record, left out of JSON and data contract
    ''' serialization so only the id travels.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore, IgnoreDataMember(), System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Customer_Conv_About() As Global.melredor.Customer.Dbconvabout
        Get
            ' An unset id returns Nothing at once, without consulting __AutoLoad or the context.
            If _customer_conv_aboutno Is Nothing Then Return Nothing

            If _Customer_Conv_About Is Nothing Then
                ' With __AutoLoad on but no context, loadCustomer_Conv_About exits quietly, so the
                ' getter returns Nothing even though the id is set.
                If __AutoLoad = True Then
                    loadCustomer_Conv_About()
                Else
                    Throw New System.Exception("Attempted to access Customer_Conv_About before calling loadCustomer_Conv_About [DBCONVABOUT]")
                End If
            End If
            Return _Customer_Conv_About
        End Get
    End Property

    ''' <summary>
    ''' String form of the id for display, for example 42 gives "42"; Nothing when no id is set.
    ''' </summary>
    Public ReadOnly Property customer_conv_aboutno_NiceID As String
        Get
            If customer_conv_aboutno Is Nothing Then Return Nothing
            Return customer_conv_aboutno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Tells only whether an object is cached, not whether its key still matches
    ''' customer_conv_aboutno.
    ''' </summary>
    Public Function isloadedCustomer_Conv_About() As Boolean
        If _Customer_Conv_About Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Leaves the id alone, so the next read of Customer_Conv_About either loads again or throws,
    ''' depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadCustomer_Conv_About()
        _Customer_Conv_About = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fetch even when a matching object is cached; cached makes the fetch go
    ''' through LoadCached instead of Load.
    ''' </summary>
    Public Sub loadCustomer_Conv_About(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim dd As MelreDorContext = _ddx
        If dd Is Nothing Then
            ' Without a context this throws only when __AutoLoad is off; with it on, the call
            ' returns and the cached field is left unchanged.
            If __AutoLoad = False Then Throw New System.Exception("_ddx DataContext not set - loadCustomer_Conv_About")
            Exit Sub
        End If

        ' A cleared id also clears any object still cached from before.
        If _customer_conv_aboutno Is Nothing Then
            _Customer_Conv_About = Nothing
            Exit Sub
        End If

        ' Fetches when nothing is cached, when reload is asked for, or when the cached object's
        ' __primarykey differs from the id, e.g. id 9 with an object keyed 7 cached.
        If _Customer_Conv_About Is Nothing OrElse reload = True OrElse _Customer_Conv_About.__primarykey <> _customer_conv_aboutno Then
            If cached Then
                _Customer_Conv_About = dd.LoadCached(Of Global.melredor.Customer.Dbconvabout)(_customer_conv_aboutno)
            Else
                _Customer_Conv_About = dd.Load(Of Global.melredor.Customer.Dbconvabout)(_customer_conv_aboutno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigns the related object directly and syncs the id from its key; unlike the id setter it
    ''' skips PropertyModify and the existence check.
    ''' </summary>
    Public Sub setCustomer_Conv_About(ByVal ob As Global.melredor.Customer.Dbconvabout)
        Dim isUpdated As Boolean
        ' Reading Me.Customer_Conv_About is safe from triggering a load here because the branch
        ' runs only when an object is already cached.
        If isloadedCustomer_Conv_About() = True Then
            If Me.Customer_Conv_About Is ob Then
                isUpdated = False
            Else
                isUpdated = True
            End If
        Else
            isUpdated = True
        End If

        _Customer_Conv_About = ob


        ' Passing Nothing clears the id; isUpdated stays True from above, so PropertyHasChanged
        ' fires even when the id was already null.
        If ob Is Nothing Then
            _customer_conv_aboutno = Nothing
        Else

            ' A different instance with the same key as the current id counts as no change, e.g.
            ' id 7 and ob keyed 7 gives isUpdated False.
            If Not _customer_conv_aboutno Is Nothing AndAlso _customer_conv_aboutno = ob.__primarykey Then
                If isUpdated = True Then
                    isUpdated = False
                End If
            Else
                ' Otherwise the id is taken from the object's key through Convert.ToInt32 and a
                ' change is reported.
                _customer_conv_aboutno = Convert.ToInt32(ob.__primarykey)
                isUpdated = True
            End If

        End If

        ' The notice names the id property, because only the id is a data member; the object
        ' property is ignored by serialization.
        If isUpdated = True Then
            PropertyHasChanged("customer_conv_aboutno")
        End If
    End Sub

    ''' <summary>
    ''' Boolean flag for the dashboard, following the plain compare-then-notify pattern.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_open_atlogin_dashboard() As Boolean
        Get
            Return _is_open_atlogin_dashboard
        End Get
        Set(ByVal value As Boolean)
            Dim upd As Boolean = False


            value = PropertyModify("is_open_atlogin_dashboard", value)
            If _is_open_atlogin_dashboard <> value Then
                upd = True
            End If


            If upd = True Then
                _is_open_atlogin_dashboard = value
                PropertyHasChanged("is_open_atlogin_dashboard")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Boolean flag tracked by the same compare-then-notify steps as the other at-login flags.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_open_atlogin_touchinv() As Boolean
        Get
            Return _is_open_atlogin_touchinv
        End Get
        Set(ByVal value As Boolean)
            Dim upd As Boolean = False


            value = PropertyModify("is_open_atlogin_touchinv", value)
            If _is_open_atlogin_touchinv <> value Then
                upd = True
            End If


            If upd = True Then
                _is_open_atlogin_touchinv = value
                PropertyHasChanged("is_open_atlogin_touchinv")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Plain boolean flag, independent of is_open_atlogin_touchinv; nothing here ties the two
    ''' together.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_open_atlogin_touchinv_only() As Boolean
        Get
            Return _is_open_atlogin_touchinv_only
        End Get
        Set(ByVal value As Boolean)
            Dim upd As Boolean = False


            value = PropertyModify("is_open_atlogin_touchinv_only", value)
            If _is_open_atlogin_touchinv_only <> value Then
                upd = True
            End If


            If upd = True Then
                _is_open_atlogin_touchinv_only = value
                PropertyHasChanged("is_open_atlogin_touchinv_only")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Text column trimmed to its first 255 characters before PropertyModify.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property email() As String
        Get
            Return _email
        End Get
        Set(ByVal value As String)
            Dim upd As Boolean = False


            If value IsNot Nothing Then
                ' Trimming sets upd to True before any compare, so a 300-character string whose
                ' first 255 characters equal the stored value still stores and raises
                ' PropertyHasChanged.
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    upd = True
                End If
            End If
            value = PropertyModify("email", value)
            If value Is Nothing Then
                If _email IsNot Nothing Then upd = True
            Else
                ' String.Equals is ordinal and case-sensitive, so "A@x" and "a@x" count as
                ' different.
                If value.Equals(_email) = False Then upd = True
            End If

            If upd = True Then
                _email = value
                PropertyHasChanged("email")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable id of a C_Designation record, following the same rules as customer_conv_aboutno: 0
    ''' means none, a real change may be checked through _ddx and drops the cached Designation.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property designationno() As Nullable(Of Integer)
        Get
            Return _designationno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim upd As Boolean = False
            If value = 0 Then
                value = Nothing
            End If

            value = PropertyModify("designationno", value)
            If value Is Nothing Then
                If _designationno IsNot Nothing Then upd = True
            Else
                If value.Equals(_designationno) = False Then upd = True
            End If

            If upd = True Then
                ' The existence query is skipped while loading, when clearing the id, or when
                ' __checkForeignExists is False.
                If Not _ddx Is Nothing AndAlso (Not value Is Nothing) AndAlso _ddx._loading = False And __checkForeignExists = True Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Designation)(value) Then Throw New DatabaseNotFoundException(String.Format("C_DESIGNATION #{0} Does Not Exist In Database [Employees]", value))
                End If


                ' Dropping _Designation keeps the object from pointing at the previous id's
                ' record.
                _Designation = Nothing
                _designationno = value
                PropertyHasChanged("designationno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy navigation to C_Designation; returns Nothing for a null id, loads on demand when
    ''' __AutoLoad is on, and otherwise throws until loadDesignation has run.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore, IgnoreDataMember(), System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Designation() As Global.melredor.Common.C_Designation
        Get
            If _designationno Is Nothing Then Return Nothing

            If _Designation Is Nothing Then
                If __AutoLoad = True Then
                    loadDesignation()
                Else
                    Throw New System.Exception("Attempted to access Designation before calling loadDesignation [C_DESIGNATION]")
                End If
            End If
            Return _Designation
        End Get
    End Property

    ''' <summary>
    ''' Display text for designationno, or Nothing when it is unset.
    ''' </summary>
    Public ReadOnly Property designationno_NiceID As String
        Get
            If designationno Is Nothing Then Return Nothing
            Return designationno.ToString
        End Get
    End Property

    ''' <summary>
    ''' True whenever any designation object is cached, whether or not it matches the current id.
    ''' </summary>
    Public Function isloadedDesignation() As Boolean
        If _Designation Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadDesignation()
        _Designation = Nothing
    End Sub

    ''' <summary>
    ''' Same fetch rules as loadCustomer_Conv_About: no context throws only when __AutoLoad is off,
    ''' a null id clears the cache, and a key mismatch triggers a fetch.
    ''' </summary>
    Public Sub loadDesignation(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim dd As MelreDorContext = _ddx
        If dd Is Nothing Then
            If __AutoLoad = False Then Throw New System.Exception("_ddx DataContext not set - loadDesignation")
            Exit Sub
        End If

        If _designationno Is Nothing Then
            _Designation = Nothing
            Exit Sub
        End If

        ' A cached object whose __primarykey no longer equals designationno is replaced, so reads
        ' never return a mismatched designation.
        If _Designation Is Nothing OrElse reload = True OrElse _Designation.__primarykey <> _designationno Then
            If cached Then
                _Designation = dd.LoadCached(Of Global.melredor.Common.C_Designation)(_designationno)
            Else
                _Designation = dd.Load(Of Global.melredor.Common.C_Designation)(_designationno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the object and aligns designationno with its key; a notice is raised unless the same
    ''' instance is cached or the key already equals the id.
    ''' </summary>
    Public Sub setDesignation(ByVal ob As Global.melredor.Common.C_Designation)
        Dim isUpdated As Boolean
        If isloadedDesignation() = True Then
            If Me.Designation Is ob Then
                isUpdated = False
            Else
                isUpdated = True
            End If
        Else
            isUpdated = True
        End If

        _Designation = ob


        If ob Is Nothing Then
            _designationno = Nothing
        Else

            ' Matching keys cancel the change flag even if a different instance was passed, so
            ' swapping copies of one record raises nothing.
            If Not _designationno Is Nothing AndAlso _designationno = ob.__primarykey Then
                If isUpdated = True Then
                    isUpdated = False
                End If
            Else
                _designationno = Convert.ToInt32(ob.__primarykey)
                isUpdated = True
            End If

        End If

        If isUpdated = True Then
            PropertyHasChanged("designationno")
        End If
    End Sub

    ''' <summary>
    ''' Free-use boolean column with no checks beyond PropertyModify and the change test.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_bool1() As Boolean
        Get
            Return _custom_bool1
        End Get
        Set(ByVal value As Boolean)
            Dim upd As Boolean = False


            value = PropertyModify("custom_bool1", value)
            If _custom_bool1 <> value Then
                upd = True
            End If


            If upd = True Then
                _custom_bool1 = value
                PropertyHasChanged("custom_bool1")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_bool2() As Boolean
        Get
            Return _custom_bool2
        End Get
        Set(ByVal value As Boolean)
            Dim upd As Boolean = False


            value = PropertyModify("custom_bool2", value)
            If _custom_bool2 <> value Then
                upd = True
            End If


            If upd = True Then
                _custom_bool2 = value
                PropertyHasChanged("custom_bool2")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_bool3() As Boolean
        Get
            Return _custom_bool3
        End Get
        Set(ByVal value As Boolean)
            Dim upd As Boolean = False


            value = PropertyModify("custom_bool3", value)
            If _custom_bool3 <> value Then
                upd = True
            End If


            If upd = True Then
                _custom_bool3 = value
                PropertyHasChanged("custom_bool3")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable date column with no bounds or zero handling; Nothing and a date are told apart
    ''' before Equals runs.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_date1() As Nullable(Of Date)
        Get
            Return _custom_date1
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim upd As Boolean = False


            value = PropertyModify("custom_date1", value)
            If value Is Nothing Then
                If _custom_date1 IsNot Nothing Then upd = True
            Else
                ' Equals compares the date values of the two nullables, so assigning an equal date
                ' raises no notice.
                If value.Equals(_custom_date1) = False Then upd = True
            End If

            If upd = True Then
                _custom_date1 = value
                PropertyHasChanged("custom_date1")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_date2() As Nullable(Of Date)
        Get
            Return _custom_date2
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim upd As Boolean = False


            value = PropertyModify("custom_date2", value)
            If value Is Nothing Then
                If _custom_date2 IsNot Nothing Then upd = True
            Else
                If value.Equals(_custom_date2) = False Then upd = True
            End If

            If upd = True Then
                _custom_date2 = value
                PropertyHasChanged("custom_date2")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_date3() As Nullable(Of Date)
        Get
            Return _custom_date3
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim upd As Boolean = False


            value = PropertyModify("custom_date3", value)
            If value Is Nothing Then
                If _custom_date3 IsNot Nothing Then upd = True
            Else
                If value.Equals(_custom_date3) = False Then upd = True
            End If

            If upd = True Then
                _custom_date3 = value
                PropertyHasChanged("custom_date3")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Plain integer column; unlike the id columns, 0 is kept as a real value and never turned into
    ''' Nothing.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_int1() As Integer
        Get
            Return _custom_int1
        End Get
        Set(ByVal value As Integer)
            Dim upd As Boolean = False


            value = PropertyModify("custom_int1", value)
            If _custom_int1 <> value Then
                upd = True
            End If


            If upd = True Then
                _custom_int1 = value
                PropertyHasChanged("custom_int1")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_int2() As Integer
        Get
            Return _custom_int2
        End Get
        Set(ByVal value As Integer)
            Dim upd As Boolean = False


            value = PropertyModify("custom_int2", value)
            If _custom_int2 <> value Then
                upd = True
            End If


            If upd = True Then
                _custom_int2 = value
                PropertyHasChanged("custom_int2")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property custom_int3() As Integer
        Get
            Return _custom_int3
        End Get
        Set(ByVal value As Integer)
            Dim upd As Boolean = False


            value = PropertyModify("custom_int3", value)
            If _custom_int3 <> value Then
                upd = True
            End If


            If upd = True Then
                _custom_int3 = value
                PropertyHasChanged("custom_int3")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Free-use text column with the same 255-character trim as email, so a trimmed assignment
    ''' always counts as a change.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_str1() As String
        Get
            Return _custom_str1
        End Get
        Set(ByVal value As String)
            Dim upd As Boolean = False


            If value IsNot Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    upd = True
                End If
            End If
            value = PropertyModify("custom_str1", value)
            If value Is Nothing Then
                If _custom_str1 IsNot Nothing Then upd = True
            Else
                If value.Equals(_custom_str1) = False Then upd = True
            End If

            If upd = True Then
                _custom_str1 = value
                PropertyHasChanged("custom_str1")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same trim and change rules as custom_str1.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_str2() As String
        Get
            Return _custom_str2
        End Get
        Set(ByVal value As String)
            Dim upd As Boolean = False


            If value IsNot Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    upd = True
                End If
            End If
            value = PropertyModify("custom_str2", value)
            If value Is Nothing Then
                If _custom_str2 IsNot Nothing Then upd = True
            Else
                If value.Equals(_custom_str2) = False Then upd = True
            End If

            If upd = True Then
                _custom_str2 = value
                PropertyHasChanged("custom_str2")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same trim and change rules as custom_str1; values of 255 characters or fewer pass through
    ''' untouched.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_str3() As String
        Get
            Return _custom_str3
        End Get
        Set(ByVal value As String)
            Dim upd As Boolean = False


            If value IsNot Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    upd = True
                End If
            End If
            value = PropertyModify("custom_str3", value)
            If value Is Nothing Then
                If _custom_str3 IsNot Nothing Then upd = True
            Else
                If value.Equals(_custom_str3) = False Then upd = True
            End If

            If upd = True Then
                _custom_str3 = value
                PropertyHasChanged("custom_str3")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable id of a Stock_Warehouse record; 0 becomes Nothing, and a real change may be checked
    ''' through _ddx and clears the cached Warehouse.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property warehouseno() As Nullable(Of Integer)
        Get
            Return _warehouseno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim upd As Boolean = False
            If value = 0 Then
                value = Nothing
            End If

            value = PropertyModify("warehouseno", value)
            If value Is Nothing Then
                If _warehouseno IsNot Nothing Then upd = True
            Else
                If value.Equals(_warehouseno) = False Then upd = True
            End If

            If upd = True Then
                If Not _ddx Is Nothing AndAlso (Not value Is Nothing) AndAlso _ddx._loading = False And __checkForeignExists = True Then
                    ' A missing warehouse raises DatabaseNotFoundException carrying the id,
                    ' leaving warehouseno and _Warehouse unchanged.
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Employees]", value))
                End If


                ' The cache is cleared before the id changes so Warehouse reloads against the new
                ' id on the next read.
                _Warehouse = Nothing
                _warehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy navigation to Stock_Warehouse, hidden from JSON and data contract serialization; it
    ''' needs loadWarehouse first when __AutoLoad is off.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore, IgnoreDataMember(), System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Warehouse() As Global.melredor.Stock.Stock_Warehouse
        Get
            If _warehouseno Is Nothing Then Return Nothing

            If _Warehouse Is Nothing Then
                If __AutoLoad = True Then
                    loadWarehouse()
                Else
                    Throw New System.Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
                End If
            End If
            Return _Warehouse
        End Get
    End Property

    ''' <summary>
    ''' String of warehouseno for display, e.g. 3 gives "3", or Nothing when unset.
    ''' </summary>
    Public ReadOnly Property warehouseno_NiceID As String
        Get
            If warehouseno Is Nothing Then Return Nothing
            Return warehouseno.ToString
        End Get
    End Property

    Public Function isloadedWarehouse() As Boolean
        If _Warehouse Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadWarehouse()
        _Warehouse = Nothing
    End Sub

    ''' <summary>
    ''' Loads the warehouse for warehouseno through Load, or LoadCached when cached is True, only
    ''' when nothing matching is already held or reload is True.
    ''' </summary>
    Public Sub loadWarehouse(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim dd As MelreDorContext = _ddx
        If dd Is Nothing Then
            If __AutoLoad = False Then Throw New System.Exception("_ddx DataContext not set - loadWarehouse")
            Exit Sub
        End If

        If _warehouseno Is Nothing Then
            _Warehouse = Nothing
            Exit Sub
        End If

        ' The key check catches a cached warehouse left from an earlier id, e.g. warehouseno 4
        ' with a cached object keyed 2 is fetched again.
        If _Warehouse Is Nothing OrElse reload = True OrElse _Warehouse.__primarykey <> _warehouseno Then
            If cached Then
                _Warehouse = dd.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
            Else
                _Warehouse = dd.Load(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigns a warehouse object and keeps warehouseno in step; Nothing clears both and always
    ''' raises a notice.
    ''' </summary>
    Public Sub setWarehouse(ByVal ob As Global.melredor.Stock.Stock_Warehouse)
        Dim isUpdated As Boolean
        If isloadedWarehouse() = True Then
            If Me.Warehouse Is ob Then
                isUpdated = False
            Else
                isUpdated = True
            End If
        Else
            isUpdated = True
        End If

        _Warehouse = ob


        If ob Is Nothing Then
            _warehouseno = Nothing
        Else

            ' Same key as the current warehouseno means no notice; any other key replaces the id
            ' through Convert.ToInt32 and notifies.
            If Not _warehouseno Is Nothing AndAlso _warehouseno = ob.__primarykey Then
                If isUpdated = True Then
                    isUpdated = False
                End If
            Else
                _warehouseno = Convert.ToInt32(ob.__primarykey)
                isUpdated = True
            End If

        End If

        ' Listeners see the change as warehouseno, the serialised column, not as Warehouse.
        If isUpdated = True Then
            PropertyHasChanged("warehouseno")
        End If
    End Sub

End Class
End Namespace
