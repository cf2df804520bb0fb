' Holds one customer row as a change-tracked entity. Each column sits in a private field behind a
' property whose setter passes the new value through PropertyModify, compares it with the stored
' value, and calls PropertyHasChanged only when the value really differs. Foreign-key columns are
' nullable integers in which zero is stored as Nothing. When a context (_ddx) is attached and not
' loading, a new id is checked for existence in the referenced table before it is accepted. Each
' such id is paired with a cached related object, which the load method fills, the getter fills on
' demand under __AutoLoad, and the id setter or set method keeps in step with the id.
Namespace DD.Customer

    <Serializable()> _
    <System.Runtime.Serialization.DataContract()> _
    Partial Public Class Dbmaster
        Inherits DDbase

        ''' <summary>
        ''' Parameterless constructor that leaves every shown field at its default, so custno starts
        ''' at 0 and each nullable id and cached related object starts at Nothing.
        ''' </summary>
        Public Sub New()
        End Sub


        ' Descendents-overrides will provide table name here
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                ' IgnoreDataMember keeps this mapping name out of serialized output, so only
                ' column values travel.
                Return "DBMASTER"
            End Get
        End Property

        ' Descendents-overrides will provide the PK value here
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                ' The key is read as custno boxed to Object, so callers of the base-class key see
                ' an Integer inside an Object.
                Return CObj(custno)
            End Get
            Set(ByVal value As Object)
                ' Writing the key goes through the custno setter, so the Object is converted to
                ' Integer there and the usual PropertyModify and change notification apply; a
                ' value that cannot convert to Integer throws on this assignment.
                custno = value
            End Set
        End Property

        ' Descendents-overrides will provide the PK column name here
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                ' Must name the same column that __primarykey reads and writes, so base-class code
                ' that pairs column name and key value stays consistent.
                Return "custno"
            End Get
        End Property


        ''' <summary>
        ''' Text form of the key; because custno is a non-nullable Integer, this never returns
        ''' Nothing, and an unset key gives "0".
        ''' </summary>
        Public ReadOnly Property custno_NiceID() As String
            Get
                Return custno.ToString()
            End Get
        End Property

#Region " PROPERTIES "
        ''' <summary>
        ''' Backing field for the key column; it stays 0 until assigned, through custno or through
        ''' __primarykey.
        ''' </summary>
        Private _custno As Integer
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property custno() As Integer
            Get
                Return _custno
            End Get
            Set(ByVal Value As Integer)
                Dim _changed As Boolean = False
                ' The value PropertyModify returns replaces the incoming one, so the base class
                ' can adjust it before the comparison and before it is stored.
                Value = PropertyModify("custno", Value)
                ' Only a real difference marks the change, so assigning the current key again
                ' raises no PropertyHasChanged.
                If _custno <> Value Then _changed = True
                If _changed Then
                    _custno = Value
                    ' Notification comes after the field is written, so anything reacting to it
                    ' reads the new custno.
                    PropertyHasChanged("custno")
                End If
            End Set
        End Property

        Private _aktief As Boolean
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property aktief() As Boolean
            Get
                Return _aktief
            End Get
            Set(ByVal Value As Boolean)
                Dim _changed As Boolean = False
                ' Boolean columns follow the same modify, compare, notify sequence as custno;
                ' setting a flag to the value it already has notifies nothing.
                Value = PropertyModify("aktief", Value)
                If _aktief <> Value Then _changed = True
                If _changed Then
                    _aktief = Value
                    PropertyHasChanged("aktief")
                End If
            End Set
        End Property

        Private _is_suspended As Boolean
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property is_suspended() As Boolean
            Get
                Return _is_suspended
            End Get
            Set(ByVal Value As Boolean)
                Dim _changed As Boolean = False
                ' Same sequence; PropertyModify may still flip the requested flag, and only the
                ' result it returns is compared.
                Value = PropertyModify("is_suspended", Value)
                If _is_suspended <> Value Then _changed = True
                If _changed Then
                    _is_suspended = Value
                    PropertyHasChanged("is_suspended")
                End If
            End Set
        End Property

        Private _has_account As Boolean
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property has_account() As Boolean
            Get
                Return _has_account
            End Get
            Set(ByVal Value As Boolean)
                Dim _changed As Boolean = False
                ' Same sequence as the other flags; the name passed to PropertyModify and
                ' PropertyHasChanged must match the property name.
                Value = PropertyModify("has_account", Value)
                If _has_account <> Value Then _changed = True
                If _changed Then
                    _has_account = Value
                    PropertyHasChanged("has_account")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nullable id of the related area row; Nothing means no area, and the setter never stores
        ''' 0.
        ''' </summary>
        Private _areano As System.Nullable(Of Integer)
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property areano() As System.Nullable(Of Integer)
            Get
                Return _areano
            End Get
            Set(ByVal Value As System.Nullable(Of Integer))
                Dim _changed As Boolean = False
                ' Zero is folded into Nothing before anything else. For example, areano = 0 stores
                ' Nothing, and if the field is already Nothing that counts as no change, so
                ' nothing is notified.
                If Value.HasValue AndAlso Value.Value = 0 Then Value = Nothing
                Value = PropertyModify("areano", Value)
                ' Nothing against a stored value counts as a change; otherwise Value.Equals
                ' compares with the stored nullable, so 7 replacing 7 is no change while 7
                ' replacing Nothing is.
                If Value Is Nothing Then
                    If Not _areano Is Nothing Then _changed = True
                ElseIf Not Value.Equals(_areano) Then
                    _changed = True
                End If
                If _changed Then
                    ' The existence check needs a context; with _ddx Nothing, any nonzero id is
                    ' accepted unchecked.
                    If Not _ddx Is Nothing Then
                        ' The check applies only to a non-Nothing id, outside a context load, and
                        ' when __checkForeignExists is on. A missing DBAREA row throws before any
                        ' field is touched, so the old id and the cached Area stay as they were;
                        ' for example, areano = 12 with no area 12 throws with 12 in the message.
                        If Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbarea)(Value) Then Throw New DatabaseNotFoundException(String.Format("DBAREA #{0} Does Not Exist In Database [Dbmaster]", Value))
                    End If
                    ' The cached Area belongs to the old id, so it is dropped before the new id is
                    ' stored; the next Area read then loads the row for the new id instead of
                    ' returning the old one.
                    Me._Area = Nothing

                    _areano = Value
                    PropertyHasChanged("areano")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Cached area for _areano, where Nothing means not loaded or no id. It is excluded from
        ''' DataContract and Json serialization, so serialized output carries only areano and
        ''' serializing never runs this getter's load.
        ''' </summary>
        Private _Area As melredor.Customer.Dbarea = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> _
        <Newtonsoft.Json.JsonIgnore()> _
        <System.ComponentModel.Browsable(True)> _
        Public Overridable ReadOnly Property Area() As melredor.Customer.Dbarea
            Get
                ' With no id there is nothing to load, so Nothing is returned without consulting
                ' the context or __AutoLoad.
                If _areano Is Nothing Then Return Nothing
                If _Area Is Nothing Then
                    ' With an id but nothing cached, __AutoLoad chooses between loading now and
                    ' throwing. If autoload is on but no context is attached, loadArea returns
                    ' without loading and this getter returns Nothing.
                    If __AutoLoad Then
                        loadArea()
                    Else
                        Throw New Exception("Attempted to access Area before calling loadArea [DBAREA]")
                    End If
                End If
                Return _Area
            End Get
        End Property

        ''' <summary>
        ''' Unlike custno_NiceID, this returns Nothing when there is no area id.
        ''' </summary>
        Public ReadOnly Property areano_NiceID() As String
            Get
                If areano Is Nothing Then Return Nothing
                Return areano.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Tests the cache alone, without loading; True means the Area getter will hand back the
        ''' cached object without calling loadArea.
        ''' </summary>
        Public Function isloadedArea() As Boolean
            If _Area Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Drops the cached object but keeps _areano, so the next Area read loads again, or throws
        ''' when __AutoLoad is off.
        ''' </summary>
        Public Sub unloadArea()
            Me._Area = Nothing
        End Sub

        ''' <summary>
        ''' Fills the Area cache from the attached context. reload forces a fresh read even when an
        ''' object is cached, and cached chooses the context's LoadCached over Load. Without a
        ''' context it throws unless __AutoLoad is set, in which case it returns doing nothing.
        ''' </summary>
        Public Sub loadArea(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim tmp1 As MelreDorContext = _ddx
            If tmp1 Is Nothing Then
                If Not __AutoLoad Then
                    Throw New Exception("_ddx DataContext not set - loadArea")
                Else
                End If
            Else
                ' An absent id clears the cache instead of querying, so after this call a Nothing
                ' id always leaves Area Nothing.
                If (_areano Is Nothing) Then
                    _Area = Nothing
                Else
                    ' Reads again when nothing is cached, when reload is asked for, or when the
                    ' cached object's key no longer equals _areano; otherwise the cached object is
                    ' kept. For example, cached area 4 with _areano 4 and reload False makes no
                    ' call to the context.
                    If Me._Area Is Nothing OrElse reload OrElse (Me._Area Is Nothing OrElse (Not Me._Area Is Nothing AndAlso Me._Area Is Nothing OrElse Me._Area.__primarykey <> _areano)) Then
                        If cached Then
                            Me._Area = tmp1.LoadCached(Of melredor.Customer.Dbarea)(_areano)
                        Else
                            Me._Area = tmp1.Load(Of melredor.Customer.Dbarea)(_areano)
                        End If
                    Else
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Attaches an area object directly and sets _areano from its key without going through the
        ''' areano setter, so neither PropertyModify nor the existence check runs.
        ''' </summary>
        Public Sub setArea(ByVal ob As melredor.Customer.Dbarea)
            Dim ischanged As Boolean
            ' First guess at whether to notify: a change unless this same instance is already
            ' cached. The key comparison below can still override the guess either way.
            If isloadedArea() Then
                If Not Area Is ob Then ischanged = True
            Else
                ischanged = True
            End If
            ' The object is cached before the id is settled, so a different instance with the same
            ' key still replaces the cached one.
            _Area = ob
            ' Passing Nothing clears both id and cache. Notification then follows the first guess,
            ' so clearing when nothing was cached still raises PropertyHasChanged.
            If ob Is Nothing Then
                _areano = Nothing
            ElseIf Not _areano Is Nothing AndAlso _areano = ob.__primarykey Then
                ischanged = False
            Else
                ' The object's key arrives as Object and is converted with Convert.ToInt32 to
                ' become the new id.
                _areano = Convert.ToInt32(ob.__primarykey)
                ischanged = True
            End If
            ' The notification names areano, the same name the areano setter reports, so listeners
            ' see one property whichever path changed the id.
            If ischanged Then PropertyHasChanged("areano")
        End Sub

        ''' <summary>
        ''' Branch id, with the same zero-to-Nothing, compare, check and cache-drop sequence as
        ''' areano, but checked against C_BRANCHES.
        ''' </summary>
        Private _branchno As System.Nullable(Of Integer)
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property branchno() As System.Nullable(Of Integer)
            Get
                Return _branchno
            End Get
            Set(ByVal Value As System.Nullable(Of Integer))
                Dim _changed As Boolean = False
                If Value.HasValue AndAlso Value.Value = 0 Then Value = Nothing
                Value = PropertyModify("branchno", Value)
                If Value Is Nothing Then
                    If Not _branchno Is Nothing Then _changed = True
                ElseIf Not Value.Equals(_branchno) Then
                    _changed = True
                End If
                If _changed Then
                    If Not _ddx Is Nothing Then
                        ' Same guarded existence check as areano; a failure throws before the id
                        ' or the cached Branch changes.
                        If Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(Value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Dbmaster]", Value))
                    End If
                    ' Drops the branch cached for the old id so that Branch reloads for the new
                    ' one.
                    Me._Branch = Nothing

                    _branchno = Value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Cached branch for _branchno, kept out of serialization like Area.
        ''' </summary>
        Private _Branch As melredor.Common.C_Branches = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> _
        <Newtonsoft.Json.JsonIgnore()> _
        <System.ComponentModel.Browsable(True)> _
        Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
            Get
                ' Same lookup order as Area: no id gives Nothing, and an empty cache either
                ' autoloads or throws.
                If _branchno Is Nothing Then Return Nothing
                If _Branch Is Nothing Then
                    If __AutoLoad Then
                        loadBranch()
                    Else
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If
                Return _Branch
            End Get
        End Property

        Public ReadOnly Property branchno_NiceID() As String
            Get
                If branchno Is Nothing Then Return Nothing
                Return branchno.ToString()
            End Get
        End Property

        Public Function isloadedBranch() As Boolean
            If _Branch Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Sub unloadBranch()
            ' Clears only the cache; _branchno is kept.
            Me._Branch = Nothing
        End Sub

        ''' <summary>
        ''' Same rules as loadArea: reload forces a read, cached picks LoadCached, and a missing
        ''' context throws unless __AutoLoad is set.
        ''' </summary>
        Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim tmp1 As MelreDorContext = _ddx
            If tmp1 Is Nothing Then
                If Not __AutoLoad Then
                    Throw New Exception("_ddx DataContext not set - loadBranch")
                Else
                End If
            Else
                If (_branchno Is Nothing) Then
                    _Branch = Nothing
                Else
                    ' Reads again when nothing is cached, on reload, or when the cached branch's
                    ' key differs from _branchno.
                    If Me._Branch Is Nothing OrElse reload OrElse (Me._Branch Is Nothing OrElse (Not Me._Branch Is Nothing AndAlso Me._Branch Is Nothing OrElse Me._Branch.__primarykey <> _branchno)) Then
                        If cached Then
                            Me._Branch = tmp1.LoadCached(Of melredor.Common.C_Branches)(_branchno)
                        Else
                            Me._Branch = tmp1.Load(Of melredor.Common.C_Branches)(_branchno)
                        End If
                    Else
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the cached branch and _branchno together, bypassing the branchno setter's
        ''' PropertyModify and existence check.
        ''' </summary>
        Public Sub setBranch(ByVal ob As melredor.Common.C_Branches)
            Dim ischanged As Boolean
            If isloadedBranch() Then
                If Not Branch Is ob Then ischanged = True
            Else
                ischanged = True
            End If
            _Branch = ob
            If ob Is Nothing Then
                _branchno = Nothing
            ElseIf Not _branchno Is Nothing AndAlso _branchno = ob.__primarykey Then
                ischanged = False
            Else
                _branchno = Convert.ToInt32(ob.__primarykey)
                ischanged = True
            End If
            If ischanged Then PropertyHasChanged("branchno")
        End Sub

        Private _budget As Decimal
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property budget() As Decimal
            Get
                Return _budget
            End Get
            Set(ByVal Value As Decimal)
                Dim _changed As Boolean = False
                ' A value above the bound from MaxValuePrecisionScale(9, 2) is clamped to that
                ' bound before PropertyModify sees it, except while an attached context is
                ' loading, when the value passes through as given.
                If Value > MaxValuePrecisionScale(9, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(9, 2)
                End If
                ' The lower bound from MinValuePrecisionScale(9, 2) is applied under the same
                ' rule, so clamping never alters values read during a context load.
                If Value < MinValuePrecisionScale(9, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(9, 2)
                End If
                Value = PropertyModify("budget", Value)
                ' Decimal comparison ignores trailing zeros, so 5.0 replacing 5.00 counts as no
                ' change and raises no notification.
                If _budget <> Value Then _changed = True
                If _changed Then
                    _budget = Value
                    PropertyHasChanged("budget")
                End If
            End Set
        End Property

        Private _cashclient As Boolean
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property cashclient() As Boolean
            Get
                Return _cashclient
            End Get
            Set(ByVal Value As Boolean)
                Dim _changed As Boolean = False
                ' Same modify, compare, notify sequence as the other Boolean columns.
                Value = PropertyModify("cashclient", Value)
                If _cashclient <> Value Then _changed = True
                If _changed Then
                    _cashclient = Value
                    PropertyHasChanged("cashclient")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Employee id, with the same nullable-id sequence as areano, checked against EMPLOYEES.
        ''' </summary>
        Private _clerkno_empno As System.Nullable(Of Integer)
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property clerkno_empno() As System.Nullable(Of Integer)
            Get
                Return _clerkno_empno
            End Get
            Set(ByVal Value As System.Nullable(Of Integer))
                Dim _changed As Boolean = False
                If Value.HasValue AndAlso Value.Value = 0 Then Value = Nothing
                Value = PropertyModify("clerkno_empno", Value)
                If Value Is Nothing Then
                    If Not _clerkno_empno Is Nothing Then _changed = True
                ElseIf Not Value.Equals(_clerkno_empno) Then
                    _changed = True
                End If
                If _changed Then
                    If Not _ddx Is Nothing Then
                        ' Existence check against the employees table under the same three
                        ' conditions as areano; a failure leaves the id and cache untouched.
                        If Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Dbmaster]", Value))
                    End If
                    ' Drops the employee cached for the old id before the new id is stored.
                    Me._Clerkno_Emp = Nothing

                    _clerkno_empno = Value
                    PropertyHasChanged("clerkno_empno")
                End If
            End Set
        End Property

        Private _Clerkno_Emp As melredor.Employee.Employees = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> _
        <System.ComponentModel.Browsable(True)> _
        <Newtonsoft.Json.JsonIgnore()> _
        Public Overridable ReadOnly Property Clerkno_Emp() As melredor.Employee.Employees
            Get
                ' No id gives Nothing; an empty cache either autoloads through loadClerkno_Emp or
                ' throws.
                If _clerkno_empno Is Nothing Then Return Nothing
                If _Clerkno_Emp Is Nothing Then
                    If __AutoLoad Then
                        loadClerkno_Emp()
                    Else
                        Throw New Exception("Attempted to access Clerkno_Emp before calling loadClerkno_Emp [EMPLOYEES]")
                    End If
                End If
                Return _Clerkno_Emp
            End Get
        End Property

        Public ReadOnly Property clerkno_empno_NiceID() As String
            Get
                If clerkno_empno Is Nothing Then Return Nothing
                Return clerkno_empno.ToString()
            End Get
        End Property

        Public Function isloadedClerkno_Emp() As Boolean
            If _Clerkno_Emp Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Sub unloadClerkno_Emp()
            Me._Clerkno_Emp = Nothing
        End Sub

        Public Sub loadClerkno_Emp(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim tmp1 As MelreDorContext = _ddx
            If tmp1 Is Nothing Then
                If Not __AutoLoad Then
                    Throw New Exception("_ddx DataContext not set - loadClerkno_Emp")
                Else
                End If
            Else
                If (_clerkno_empno Is Nothing) Then
                    _Clerkno_Emp = Nothing
                Else
                    ' Reloads when nothing is cached, on reload, or when the cached employee's key
                    ' differs from _clerkno_empno.
                    If Me._Clerkno_Emp Is Nothing OrElse reload OrElse (Me._Clerkno_Emp Is Nothing OrElse (Not Me._Clerkno_Emp Is Nothing AndAlso Me._Clerkno_Emp Is Nothing OrElse Me._Clerkno_Emp.__primarykey <> _clerkno_empno)) Then
                        If cached Then
                            Me._Clerkno_Emp = tmp1.LoadCached(Of melredor.Employee.Employees)(_clerkno_empno)
                        Else
                            Me._Clerkno_Emp = tmp1.Load(Of melredor.Employee.Employees)(_clerkno_empno)
                        End If
                    Else
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the cached employee and the id together, bypassing the clerkno_empno setter's
        ''' PropertyModify and existence check.
        ''' </summary>
        Public Sub setClerkno_Emp(ByVal ob As melredor.Employee.Employees)
            Dim ischanged As Boolean
            If isloadedClerkno_Emp() Then
                If Not Clerkno_Emp Is ob Then ischanged = True
            Else
                ischanged = True
            End If
            _Clerkno_Emp = ob
            If ob Is Nothing Then
                _clerkno_empno = Nothing
            ElseIf Not _clerkno_empno Is Nothing AndAlso _clerkno_empno = ob.__primarykey Then
                ischanged = False
            Else
                _clerkno_empno = Convert.ToInt32(ob.__primarykey)
                ischanged = True
            End If
            If ischanged Then PropertyHasChanged("clerkno_empno")
        End Sub

        ''' <summary>
        ''' A second id into the same branches table as branchno, with its own cached object, so the
        ''' two ids can point at different branch rows.
        ''' </summary>
        Private _clientofcompanyno As System.Nullable(Of Integer)
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property clientofcompanyno() As System.Nullable(Of Integer)
            Get
                Return _clientofcompanyno
            End Get
            Set(ByVal Value As System.Nullable(Of Integer))
                Dim _changed As Boolean = False
                If Value.HasValue AndAlso Value.Value = 0 Then Value = Nothing
                Value = PropertyModify("clientofcompanyno", Value)
                If Value Is Nothing Then
                    If Not _clientofcompanyno Is Nothing Then _changed = True
                ElseIf Not Value.Equals(_clientofcompanyno) Then
                    _changed = True
                End If
                If _changed Then
                    If Not _ddx Is Nothing Then
                        ' Checked against C_BRANCHES, the same table as branchno, under the same
                        ' conditions.
                        If Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(Value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Dbmaster]", Value))
                    End If
                    ' Drops the branch cached for the old id; the Branch cache for branchno is
                    ' left alone.
                    Me._Clientofcompany = Nothing

                    _clientofcompanyno = Value
                    PropertyHasChanged("clientofcompanyno")
                End If
            End Set
        End Property

        Private _Clientofcompany As melredor.Common.C_Branches = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> _
        <Newtonsoft.Json.JsonIgnore()> _
        <System.ComponentModel.Browsable(True)> _
        Public Overridable ReadOnly Property Clientofcompany() As melredor.Common.C_Branches
            Get
                If _clientofcompanyno Is Nothing Then Return Nothing
                If _Clientofcompany Is Nothing Then
                    If __AutoLoad Then
                        loadClientofcompany()
                    Else
                        Throw New Exception("Attempted to access Clientofcompany before calling loadClientofcompany [C_BRANCHES]")
                    End If
                End If
                Return _Clientofcompany
            End Get
        End Property

        Public ReadOnly Property clientofcompanyno_NiceID() As String
            Get
                If clientofcompanyno Is Nothing Then Return Nothing
                Return clientofcompanyno.ToString()
            End Get
        End Property

        Public Function isloadedClientofcompany() As Boolean
            If _Clientofcompany Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Sub unloadClientofcompany()
            Me._Clientofcompany = Nothing
        End Sub

        Public Sub loadClientofcompany(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim tmp1 As MelreDorContext = _ddx
            If tmp1 Is Nothing Then
                If Not __AutoLoad Then
                    Throw New Exception("_ddx DataContext not set - loadClientofcompany")
                Else
                End If
            Else
                If (_clientofcompanyno Is Nothing) Then
                    _Clientofcompany = Nothing
                Else
                    ' Reloads when nothing is cached, on reload, or when the cached object's key
                    ' differs from _clientofcompanyno.
                    If Me._Clientofcompany Is Nothing OrElse reload OrElse (Me._Clientofcompany Is Nothing OrElse (Not Me._Clientofcompany Is Nothing AndAlso Me._Clientofcompany Is Nothing OrElse Me._Clientofcompany.__primarykey <> _clientofcompanyno)) Then
                        If cached Then
                            Me._Clientofcompany = tmp1.LoadCached(Of melredor.Common.C_Branches)(_clientofcompanyno)
                        Else
                            Me._Clientofcompany = tmp1.Load(Of melredor.Common.C_Branches)(_clientofcompanyno)
                        End If
                    Else
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets this cache and _clientofcompanyno only; branchno and its cached Branch are not
        ''' touched.
        ''' </summary>
        Public Sub setClientofcompany(ByVal ob As melredor.Common.C_Branches)
            Dim ischanged As Boolean
            If isloadedClientofcompany() Then
                If Not Clientofcompany Is ob Then ischanged = True
            Else
                ischanged = True
            End If
            _Clientofcompany = ob
            If ob Is Nothing Then
                _clientofcompanyno = Nothing
            ElseIf Not _clientofcompanyno Is Nothing AndAlso _clientofcompanyno = ob.__primarykey Then
                ischanged = False
            Else
                _clientofcompanyno = Convert.ToInt32(ob.__primarykey)
                ischanged = True
            End If
            If ischanged Then PropertyHasChanged("clientofcompanyno")
        End Sub

        Private _companyno As String
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property companyno() As String
            Get
                Return _companyno
            End Get
            Set(ByVal Value As String)
                Dim _changed As Boolean = False
                ' Text longer than 20 characters is cut to its first 20; for example, a
                ' 25-character value keeps characters 0 to 19. The cut alone marks a change, so
                ' PropertyHasChanged is raised even when the shortened text equals the stored one.
                If Not Value Is Nothing AndAlso Value.Length > 20 Then
                    ' TRUNCATING : WARN 
                    Value = Value.Substring(0, 20)
                    _changed = True
                End If
                Value = PropertyModify("companyno", Value)
                ' Nothing against a stored string counts as a change; otherwise String.Equals
                ' compares ordinally and case-sensitively, so "ab" replacing "AB" is a change.
                If Value Is Nothing Then
                    If Not _companyno Is Nothing Then _changed = True
                ElseIf Not Value.Equals(_companyno) Then
                    _changed = True
                End If
                If _changed Then
                    _companyno = Value
                    PropertyHasChanged("companyno")
                End If
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Backing fields for the remaining columns. Each nullable integer id is declared beside a
        ''' field of the referenced entity type, the same id-and-cached-object pairing used by
        ''' _areano and _Area.
        ''' </summary>
        Private _creditlimit As Decimal
        Private _currencyno As System.Nullable(Of Integer)
        Private _Currency As melredor.Common.C_Currency = Nothing
        Private _dateaccopen As System.Nullable(Of DateTime)
        Private _datelastbuy As System.Nullable(Of DateTime)
        Private _datelastpayment As System.Nullable(Of DateTime)
        Private _datelastvisit As System.Nullable(Of DateTime)
        Private _dbcode As String
        ''' <summary>
        ''' Unlike the ids paired with cached objects, _discountno and _forecastno are plain
        ''' Integers with no related-object field beside them.
        ''' </summary>
        Private _discountno As Integer
        Private _discountrate As Decimal
        Private _fax As String
        Private _firstname As String
        Private _forecastno As Integer
        Private _freightmethodsno As System.Nullable(Of Integer)
        Private _Freightmethods As melredor.Common.C_Freightmethods = Nothing
        Private _groupdifno As System.Nullable(Of Integer)
        Private _Groupdif As melredor.Customer.Dbgroupdifferentiation = Nothing
        Private _groupno As System.Nullable(Of Integer)
        Private _Group As melredor.Customer.Dbgroups = Nothing
        Private _groupsizeno As System.Nullable(Of Integer)
        Private _Groupsize As melredor.Customer.Dbgroupsize = Nothing
        Private _initial As String
        Private _interactionno As System.Nullable(Of Integer)
        Private _Interaction As melredor.Customer.Dbinteractions = Nothing
        Private _interest As Decimal
        Private _isautoreconcile As Boolean
        Private _jobfunctionno As System.Nullable(Of Integer)
        Private _Jobfunction As melredor.Common.C_Jobfunction = Nothing
        Private _languageno As System.Nullable(Of Integer)
        Private _Language As melredor.Common.C_Languages = Nothing
        Private _leader As Boolean
        Private _leadratingno As System.Nullable(Of Integer)
        Private _Leadrating As melredor.Customer.Dbleadrating = Nothing
        Private _leadsourceno As System.Nullable(Of Integer)
        Private _Leadsource As melredor.Customer.Dbleadsource = Nothing
        Private _leadstatusno As System.Nullable(Of Integer)
        Private _Leadstatus As melredor.Customer.Dbleadstatus = Nothing
        Private _memo As String
        Private _name As String
        Private _nameregistered As String
        Private _openitem As Boolean
        Private _paidbyno As System.Nullable(Of Integer)
        ''' <summary>
        ''' _paidbyno pairs with another Dbmaster, so the related row can be a customer entity of
        ''' this same class.
        ''' </summary>
        Private _Paidby As melredor.Customer.Dbmaster = Nothing
        Private _password_ As String
        Private _passwordemailstatement As String
        Private _paymenttermsno As System.Nullable(Of Integer)
        Private _Paymentterms As melredor.Customer.Dbpaymentterms = Nothing
        Private _pipelineno As System.Nullable(Of Integer)
        Private _Pipeline As melredor.Customer.Dbsalespipeline = Nothing
        Private _pricelevel As Integer
        Private _rdcheque As Boolean
        Private _rep_empno As System.Nullable(Of Integer)
        ''' <summary>
        ''' _rep_empno, like _clerkno_empno and _edit_userno, pairs with an Employees object, so
        ''' several ids here refer to the same employees type.
        ''' </summary>
        Private _Rep_Emp As melredor.Employee.Employees = Nothing
        Private _routno_id As System.Nullable(Of Integer)
        Private _Rout_Id As melredor.Customer.Dbroute = Nothing
        Private _satisfactionno As System.Nullable(Of Integer)
        Private _Satisfaction As melredor.Customer.Dbsatisfaction = Nothing
        Private _scancreditapp As Boolean
        Private _scanguarantee As Boolean
        Private _scaniddocument As Boolean
        Private _scanlease As Boolean
        Private _scanproofaddres As Boolean
        Private _scanrental As Boolean
        Private _scansundries As Boolean
        Private _scansurety As Boolean
        Private _serverno As Integer
        Private _servicecontractno As System.Nullable(Of Integer)
        Private _Servicecontract As melredor.Customer.Db_Service_Contract = Nothing
        Private _statusno1 As System.Nullable(Of Integer)
        Private _Status1 As melredor.Customer.Dbstatus1 = Nothing
        Private _statusno2 As System.Nullable(Of Integer)
        Private _Status2 As melredor.Customer.Dbstatus2 = Nothing
        Private _tel As String
        Private _tillnotice As String
        Private _titleno As System.Nullable(Of Integer)
        Private _Title As melredor.Common.C_Title = Nothing
        Private _username As String
        Private _vatregistration As String
        Private _workshopclient As Boolean
        Private _has_dtorder As Boolean
        Private _scandtorder As Boolean
        Private _edit_userno As System.Nullable(Of Integer)
        Private _Edit_User As melredor.Employee.Employees = Nothing
        Private _edit_date As System.Nullable(Of DateTime)
        Private _identitynumber As String
        ''' <summary>
        ''' Four numbered slots each of integer, date, string and Boolean; nothing in this class
        ''' ties them to a meaning beyond their types.
        ''' </summary>
        Private _custom_int_1 As Integer
        Private _custom_int_2 As Integer
        Private _custom_int_3 As Integer
        Private _custom_int_4 As Integer
        Private _custom_date_1 As System.Nullable(Of DateTime)
        Private _custom_date_2 As System.Nullable(Of DateTime)
        Private _custom_date_3 As System.Nullable(Of DateTime)
        Private _custom_date_4 As System.Nullable(Of DateTime)
        Private _loyaltycard_number As String
        Private _loyaltycard_typeno As System.Nullable(Of Integer)
        Private _Loyaltycard_Type As melredor.Customer.Db_Loyaltycard_Type = Nothing
        Private _loyaltycard_points As Decimal
        Private _has_image_loyaltycard_holder As Boolean
        Private _has_image_loyaltycard_signiture As Boolean
        Private _custom_str_1 As String
        Private _custom_str_2 As String
        Private _custom_str_3 As String
        Private _custom_str_4 As String
        Private _custom_bool_1 As Boolean
        Private _custom_bool_2 As Boolean
        Private _custom_bool_3 As Boolean
        Private _custom_bool_4 As Boolean
        Private _webaddress As String
        Private _loyaltycard_expiry As System.Nullable(Of DateTime)
        Private _statement_sent_date As System.Nullable(Of DateTime)
        Private _taxsystemno As System.Nullable(Of Integer)
        Private _Taxsystem As melredor.Common.C_Tax_System = Nothing
        Private _webshop_customer_id As String
        Private _webshop_updated As System.Nullable(Of DateTime)
        Private _automatic_line_discount As Decimal
        Private _dealerno As System.Nullable(Of Integer)
        ''' <summary>
        ''' _dealerno pairs with an object from the supplier namespace rather than the customer one.
        ''' </summary>
        Private _Dealer As melredor.Supplier.Crmaster = Nothing
        Private _loyaltycard_welcome_sent As Boolean
        Private _loyaltycard_welcome_sent_date As System.Nullable(Of DateTime)
        Private _brisavex_enable As Boolean
        Private _brisavex_apikey As String
        Private _brisavex_pricelist As Integer
        Private _brisavex_pricelevel As Integer
        Private _defaultwarehouseno As System.Nullable(Of Integer)
        Private _Defaultwarehouse As melredor.Stock.Stock_Warehouse = Nothing
        Private _salestaxoverrideno As System.Nullable(Of Integer)
        Private _Salestaxoverride As melredor.Common.C_Vattable = Nothing
        Private _order_required As Boolean
        ''' <summary>
        ''' Day and month of birth are kept as two separate Integers rather than one date, and both
        ''' start at 0.
        ''' </summary>
        Private _birthday_day As Integer
        Private _birthday_month As Integer
        Private _email_invoice_automatically As Boolean
        Private _email_receipt_automatically As Boolean
        Private _allocation_type As String
        Private _pricing_type As String
        Private _pricing_markup As Decimal
        Private _pricecontractno As System.Nullable(Of Integer)
        Private _Pricecontract As melredor.Customer.Db_Price_Contract = Nothing
        Private _verification_password As String
        Private _webgroupno As System.Nullable(Of Integer)
        Private _Webgroup As melredor.Customer.Db_Webgroup = Nothing
        Private _note As String

    End Class

End Namespace
