' Holds the Jobcard entity's column-name constants and its change-tracked column properties. Each
' setter runs the incoming value through PropertyModify and compares the result with its backing
' field. Only when the value really differs does it store the value and call PropertyHasChanged
' with the matching constant. Foreign-key setters treat 0 as Nothing and, while a data context is
' attached and not loading, check that the target row exists. They also drop the cached related
' object so it is fetched again. Related-object getters load on demand under __AutoLoad and
' otherwise need the matching load method first; the set methods keep object and id in step.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.Attributes
Imports melredor.Common
Imports melredor.Customer
Imports melredor.Employee
Imports melredor.DD.Finance
Imports melredor.Invoice
Imports melredor.Stock

Namespace DD.Jobcard_
Partial Public Class Jobcard
    Inherits DDbase

#Region "Field Name Constants"

    ''' <summary>
    ''' Each constant is the single key a setter passes to both PropertyModify and
    ''' PropertyHasChanged, so a modify hook and the change notification always refer to the same
    ''' field by the same string.
    ''' </summary>
    Public Const FLD_CUSTOMERSERVICEITEMNO As String = "customerserviceitemno"
    Public Const FLD_DATECLIENTFETCH As String = "dateclientfetch"
    Public Const FLD_DATECOMPLETED As String = "datecompleted"
    Public Const FLD_DATEIN As String = "datein"
    Public Const FLD_DATESTART As String = "datestart"
    Public Const FLD_EDITDATE As String = "editdate"
    Public Const FLD_EMPLOYEENO As String = "employeeno"
    Public Const FLD_EXPORTED As String = "exported"
    Public Const FLD_GRVNO As String = "grvno"
    Public Const FLD_INTERNALJOB As String = "internaljob"
    Public Const FLD_INVOICENO As String = "invoiceno"
    Public Const FLD_ISTEMPLATE As String = "istemplate"
    Public Const FLD_JOBCARDTYPE As String = "jobcardtype"
    Public Const FLD_MEMO As String = "memo"
    Public Const FLD_NAMEFETCH As String = "namefetch"
    Public Const FLD_NOTE1 As String = "note1"
    Public Const FLD_NOTE2 As String = "note2"
    Public Const FLD_ORDERCLIENT As String = "orderclient"
    Public Const FLD_PROJECTNO As String = "projectno"


#End Region

#Region "Properties"

    ''' <summary>
    ''' Foreign-key id for a Db_Serviceitems row. Assigning a new id validates it, clears the cached
    ''' Customerserviceitem object and raises a change notification only when the stored id actually
    ''' moves.
    ''' </summary>
    <DataMember>
    Public Overridable Property customerserviceitemno() As Integer?
        Get
            Return _customerserviceitemno
        End Get
        Set(value As Integer?)
            ' Zero and Nothing both mean no linked service item. For example, assigning 0 stores
            ' Nothing, so a cleared id and a never-set id compare equal. This happens before
            ' PropertyModify, so the hook never receives 0.
            If Not value.HasValue OrElse value.Value = 0 Then value = Nothing
            Dim _isChanged As Boolean = False

            ' PropertyModify can replace the value. The change test and the stored result use what
            ' it returns, not what the caller passed.
            value = PropertyModify(FLD_CUSTOMERSERVICEITEMNO, value)

            'Integer?
            If Not value.HasValue Then
                ' Nothing replacing Nothing is no change; Nothing replacing a value is.
                If _customerserviceitemno.HasValue Then _isChanged = True
            Else
                ' Equals on two Integer? values compares their contents, so assigning 5 over a
                ' stored 5 raises no notification and skips the existence check.
                If Not value.Equals(_customerserviceitemno) Then _isChanged = True
            End If


            If _isChanged Then

                ' The lookup runs only when a context is attached, the new id is non-null, the
                ' context is not in its loading phase and __checkForeignExists is set. It runs
                ' before any field is touched, so a missing row throws and leaves the id, the
                ' cached object and the change state as they were.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Db_Serviceitems)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DB_SERVICEITEMS #{0} Does Not Exist In Database [Jobcard]", value))
                End If

                ' Dropping the cached object makes the next Customerserviceitem read fetch the row
                ' for the new id instead of returning the record for the old one.
                _Customerserviceitem = Nothing
                _customerserviceitemno = value
                PropertyHasChanged(FLD_CUSTOMERSERVICEITEMNO)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazily resolved related record, kept out of JSON and the data contract so serialization
    ''' carries only the id. It returns Nothing when there is no id. Otherwise it returns the cached
    ''' object, loading it first under __AutoLoad or throwing if nothing was loaded.
    ''' </summary>
    <Browsable(True)>
    <JsonIgnore, IgnoreDataMember>
    Public Overridable ReadOnly Property Customerserviceitem() As Db_Serviceitems
        Get
            If Not _customerserviceitemno.HasValue Then Return Nothing
            If _Customerserviceitem Is Nothing Then
                ' If no context is attached, loadCustomerserviceitem returns silently under
                ' __AutoLoad, so this getter can return Nothing even though an id is set.
                If __AutoLoad Then
                    loadCustomerserviceitem()
                Else
                    Throw New Exception("Attempted to access Customerserviceitem before calling loadCustomerserviceitem [DB_SERVICEITEMS]")
                End If
            End If
            Return _Customerserviceitem
        End Get
    End Property

    ''' <summary>
    ''' Text form of the id, or Nothing when unset; for example id 42 gives "42".
    ''' </summary>
    Public ReadOnly Property customerserviceitemno_NiceID As String
        Get
            If customerserviceitemno Is Nothing Then Return Nothing
            Dim idVal = customerserviceitemno
            Return idVal.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached, not whether it still matches the current id.
    ''' </summary>
    Public Function isloadedCustomerserviceitem() As Boolean
        If _Customerserviceitem Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadCustomerserviceitem()
        _Customerserviceitem = Nothing
    End Sub

    ''' <summary>
    ''' Brings _Customerserviceitem in line with _customerserviceitemno. With no context it returns
    ''' quietly under __AutoLoad and throws otherwise. A missing id clears the cache. The reload
    ''' flag forces a fetch, and cached chooses LoadCached over Load.
    ''' </summary>
    Public Sub loadCustomerserviceitem(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadCustomerserviceitem")
        End If
        If Not _customerserviceitemno.HasValue Then
            _Customerserviceitem = Nothing
        Else
            ' A fetch happens when nothing is cached, when reload is set, or when the cached
            ' object's key no longer matches the id. For example, a cached record 7 while the id
            ' is 9 triggers a load of 9.
            If _Customerserviceitem Is Nothing OrElse reload OrElse (Not _Customerserviceitem Is Nothing AndAlso _Customerserviceitem.__primarykey <> _customerserviceitemno) Then
                If cached Then
                    _Customerserviceitem = ddx.LoadCached(Of Db_Serviceitems)(_customerserviceitemno)
                Else
                    _Customerserviceitem = ddx.Load(Of Db_Serviceitems)(_customerserviceitemno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the related object and its id together, bypassing PropertyModify and the existence
    ''' check. A null argument clears the id. The notification then follows only the object
    ''' comparison above, which is true whenever nothing was loaded. For a non-null argument, the id
    ''' comparison below decides.
    ''' </summary>
    Public Sub setCustomerserviceitem(ob As Db_Serviceitems)
        Dim _isChanged As Boolean
        If isloadedCustomerserviceitem() Then
            ' The object is already loaded, so the getter returns it directly without calling
            ' loadCustomerserviceitem.
            If Not Customerserviceitem Is ob Then
                _isChanged = True
            Else
                _Customerserviceitem = ob
                _isChanged = False
            End If
        Else
            _isChanged = True
        End If
        _Customerserviceitem = ob
        If ob Is Nothing Then
            _customerserviceitemno = Nothing
        Else
            ' With a non-null object, the ids decide. If the stored id is 12 and ob.__primarykey
            ' is 12, no notification is raised even when a different instance was passed.
            ' Otherwise the id becomes Convert.ToInt32 of the key and a notification follows.
            If _customerserviceitemno.HasValue AndAlso _customerserviceitemno = ob.__primarykey Then
                _isChanged = False
            Else
                _customerserviceitemno = Convert.ToInt32(ob.__primarykey)
                _isChanged = True
            End If
        End If
        If _isChanged Then PropertyHasChanged(FLD_CUSTOMERSERVICEITEMNO)
    End Sub

    ''' <summary>
    ''' Plain nullable date column with no foreign key. It follows the same modify, compare, store
    ''' and notify sequence as the other columns.
    ''' </summary>
    <DataMember>
    Public Overridable Property dateclientfetch() As DateTime?
        Get
            Return _dateclientfetch
        End Get
        Set(value As DateTime?)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_DATECLIENTFETCH, value)

            'DateTime?
            If Not value.HasValue Then
                If _dateclientfetch.HasValue Then _isChanged = True
            Else
                ' DateTime equality compares tick counts only, so two values of the same instant
                ' with different Kind count as unchanged, while any tick difference counts as a
                ' change.
                If Not value.Equals(_dateclientfetch) Then _isChanged = True
            End If


            If _isChanged Then
                _dateclientfetch = value
                PropertyHasChanged(FLD_DATECLIENTFETCH)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable completion date, tracked with the same compare-then-notify sequence; assigning
    ''' Nothing over a set date raises a notification.
    ''' </summary>
    <DataMember>
    Public Overridable Property datecompleted() As DateTime?
        Get
            Return _datecompleted
        End Get
        Set(value As DateTime?)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_DATECOMPLETED, value)

            'DateTime?
            If Not value.HasValue Then
                If _datecompleted.HasValue Then _isChanged = True
            Else
                If Not value.Equals(_datecompleted) Then _isChanged = True
            End If


            If _isChanged Then
                _datecompleted = value
                PropertyHasChanged(FLD_DATECOMPLETED)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable date column using the same nullable change test as dateclientfetch.
    ''' </summary>
    <DataMember>
    Public Overridable Property datein() As DateTime?
        Get
            Return _datein
        End Get
        Set(value As DateTime?)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_DATEIN, value)

            'DateTime?
            If Not value.HasValue Then
                If _datein.HasValue Then _isChanged = True
            Else
                If Not value.Equals(_datein) Then _isChanged = True
            End If


            If _isChanged Then
                _datein = value
                PropertyHasChanged(FLD_DATEIN)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable date column; an equal assignment is a no-op with no notification.
    ''' </summary>
    <DataMember>
    Public Overridable Property datestart() As DateTime?
        Get
            Return _datestart
        End Get
        Set(value As DateTime?)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_DATESTART, value)

            'DateTime?
            If Not value.HasValue Then
                If _datestart.HasValue Then _isChanged = True
            Else
                If Not value.Equals(_datestart) Then _isChanged = True
            End If


            If _isChanged Then
                _datestart = value
                PropertyHasChanged(FLD_DATESTART)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable date column stored as given. Nothing here stamps it automatically; it changes only
    ''' through this setter.
    ''' </summary>
    <DataMember>
    Public Overridable Property editdate() As DateTime?
        Get
            Return _editdate
        End Get
        Set(value As DateTime?)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_EDITDATE, value)

            'DateTime?
            If Not value.HasValue Then
                If _editdate.HasValue Then _isChanged = True
            Else
                If Not value.Equals(_editdate) Then _isChanged = True
            End If


            If _isChanged Then
                _editdate = value
                PropertyHasChanged(FLD_EDITDATE)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Foreign-key id for an Employees row. It follows the same normalize, validate, clear-cache
    ''' and notify sequence as customerserviceitemno.
    ''' </summary>
    <DataMember>
    Public Overridable Property employeeno() As Integer?
        Get
            Return _employeeno
        End Get
        Set(value As Integer?)
            ' An employee id of 0 is stored as Nothing, so it never reaches the existence check.
            If Not value.HasValue OrElse value.Value = 0 Then value = Nothing
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_EMPLOYEENO, value)

            'Integer?
            If Not value.HasValue Then
                If _employeeno.HasValue Then _isChanged = True
            Else
                If Not value.Equals(_employeeno) Then _isChanged = True
            End If


            If _isChanged Then

                ' Employee existence is checked only outside context loading and only when
                ' __checkForeignExists is on. Rows read from the database therefore skip the extra
                ' lookup.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Employees)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Jobcard]", value))
                End If

                ' Clearing _Employee forces the Employee getter to fetch the newly referenced
                ' employee.
                _Employee = Nothing
                _employeeno = value
                PropertyHasChanged(FLD_EMPLOYEENO)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazily resolved employee: Nothing without an id, loaded on first access under __AutoLoad,
    ''' otherwise an exception until loadEmployee has run.
    ''' </summary>
    <Browsable(True)>
    <JsonIgnore, IgnoreDataMember>
    Public Overridable ReadOnly Property Employee() As Employees
        Get
            If Not _employeeno.HasValue Then Return Nothing
            If _Employee Is Nothing Then
                If __AutoLoad Then
                    loadEmployee()
                Else
                    Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                End If
            End If
            Return _Employee
        End Get
    End Property

    ''' <summary>
    ''' String form of employeeno, or Nothing when no employee is linked.
    ''' </summary>
    Public ReadOnly Property employeeno_NiceID As String
        Get
            If employeeno Is Nothing Then Return Nothing
            Dim idVal = employeeno
            Return idVal.ToString()
        End Get
    End Property

    Public Function isloadedEmployee() As Boolean
        If _Employee Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEmployee()
        _Employee = Nothing
    End Sub

    ''' <summary>
    ''' Fetches the employee when none is cached, when reload is set or when the cached key differs
    ''' from _employeeno. cached switches to LoadCached.
    ''' </summary>
    Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadEmployee")
        End If
        If Not _employeeno.HasValue Then
            _Employee = Nothing
        Else
            If _Employee Is Nothing OrElse reload OrElse (Not _Employee Is Nothing AndAlso _Employee.__primarykey <> _employeeno) Then
                If cached Then
                    _Employee = ddx.LoadCached(Of Employees)(_employeeno)
                Else
                    _Employee = ddx.Load(Of Employees)(_employeeno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Links an employee object and copies its key into employeeno. A notification is raised only
    ''' when the resulting id differs, or when a null argument is given while no object was loaded.
    ''' </summary>
    Public Sub setEmployee(ob As Employees)
        Dim _isChanged As Boolean
        If isloadedEmployee() Then
            If Not Employee Is ob Then
                _isChanged = True
            Else
                _Employee = ob
                _isChanged = False
            End If
        Else
            _isChanged = True
        End If
        _Employee = ob
        If ob Is Nothing Then
            _employeeno = Nothing
        Else
            If _employeeno.HasValue AndAlso _employeeno = ob.__primarykey Then
                _isChanged = False
            Else
                _employeeno = Convert.ToInt32(ob.__primarykey)
                _isChanged = True
            End If
        End If
        If _isChanged Then PropertyHasChanged(FLD_EMPLOYEENO)
    End Sub

    ''' <summary>
    ''' Non-nullable integer, so 0 is a real value here and is not turned into Nothing.
    ''' </summary>
    <DataMember>
    Public Overridable Property exported() As Integer
        Get
            Return _exported
        End Get
        Set(value As Integer)
            Dim _isChanged As Boolean = False

            ' After PropertyModify, a plain integer comparison decides the change; assigning the
            ' stored value again does nothing.
            value = PropertyModify(FLD_EXPORTED, value)

            'Integer
            If Not _exported = value Then
                _isChanged = True
            End If


            If _isChanged Then
                _exported = value
                PropertyHasChanged(FLD_EXPORTED)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Foreign-key id for a St_Goods_Receiving row; 0 and Nothing both mean no linked record.
    ''' </summary>
    <DataMember>
    Public Overridable Property grvno() As Integer?
        Get
            Return _grvno
        End Get
        Set(value As Integer?)
            If Not value.HasValue OrElse value.Value = 0 Then value = Nothing
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_GRVNO, value)

            'Integer?
            If Not value.HasValue Then
                If _grvno.HasValue Then _isChanged = True
            Else
                If Not value.Equals(_grvno) Then _isChanged = True
            End If


            If _isChanged Then

                ' A goods-receiving id that does not exist throws DatabaseNotFoundException before
                ' the field changes, under the same conditions as the other foreign keys.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of St_Goods_Receiving)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("ST_GOODS_RECEIVING #{0} Does Not Exist In Database [Jobcard]", value))
                End If

                ' Invalidates the cached Grv so the next read resolves the new id.
                _Grv = Nothing
                _grvno = value
                PropertyHasChanged(FLD_GRVNO)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazily resolved goods-receiving record, excluded from serialization and loaded through
    ''' loadGrv.
    ''' </summary>
    <Browsable(True)>
    <JsonIgnore, IgnoreDataMember>
    Public Overridable ReadOnly Property Grv() As St_Goods_Receiving
        Get
            If Not _grvno.HasValue Then Return Nothing
            If _Grv Is Nothing Then
                If __AutoLoad Then
                    loadGrv()
                Else
                    Throw New Exception("Attempted to access Grv before calling loadGrv [ST_GOODS_RECEIVING]")
                End If
            End If
            Return _Grv
        End Get
    End Property

    Public ReadOnly Property grvno_NiceID As String
        Get
            If grvno Is Nothing Then Return Nothing
            Dim idVal = grvno
            Return idVal.ToString()
        End Get
    End Property

    Public Function isloadedGrv() As Boolean
        If _Grv Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadGrv()
        _Grv = Nothing
    End Sub

    ''' <summary>
    ''' Same loading rules as loadCustomerserviceitem. A cached record whose key no longer equals
    ''' _grvno is replaced on the next call.
    ''' </summary>
    Public Sub loadGrv(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadGrv")
        End If
        If Not _grvno.HasValue Then
            _Grv = Nothing
        Else
            If _Grv Is Nothing OrElse reload OrElse (Not _Grv Is Nothing AndAlso _Grv.__primarykey <> _grvno) Then
                If cached Then
                    _Grv = ddx.LoadCached(Of St_Goods_Receiving)(_grvno)
                Else
                    _Grv = ddx.Load(Of St_Goods_Receiving)(_grvno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigns the goods-receiving object and its id together without the existence check that the
    ''' grvno setter performs.
    ''' </summary>
    Public Sub setGrv(ob As St_Goods_Receiving)
        Dim _isChanged As Boolean
        If isloadedGrv() Then
            If Not Grv Is ob Then
                _isChanged = True
            Else
                _Grv = ob
                _isChanged = False
            End If
        Else
            _isChanged = True
        End If
        _Grv = ob
        If ob Is Nothing Then
            _grvno = Nothing
        Else
            If _grvno.HasValue AndAlso _grvno = ob.__primarykey Then
                _isChanged = False
            Else
                _grvno = Convert.ToInt32(ob.__primarykey)
                _isChanged = True
            End If
        End If
        If _isChanged Then PropertyHasChanged(FLD_GRVNO)
    End Sub

    ''' <summary>
    ''' Boolean flag compared by simple equality, so only a real flip raises a notification.
    ''' </summary>
    <DataMember>
    Public Overridable Property internaljob() As Boolean
        Get
            Return _internaljob
        End Get
        Set(value As Boolean)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_INTERNALJOB, value)

            'Boolean
            If Not _internaljob = value Then
                _isChanged = True
            End If


            If _isChanged Then
                _internaljob = value
                PropertyHasChanged(FLD_INTERNALJOB)
            End If
        End Set
    End Property

    ''' <summary>
    ''' LINKED INVOICE TRACKING NUMBER
    ''' </summary>
    <DataMember>
    Public Overridable Property invoiceno() As Integer?
        Get
            Return _invoiceno
        End Get
        Set(value As Integer?)
            ' An invoice id of 0 is treated as unlinked and stored as Nothing.
            If Not value.HasValue OrElse value.Value = 0 Then value = Nothing
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_INVOICENO, value)

            'Integer?
            If Not value.HasValue Then
                If _invoiceno.HasValue Then _isChanged = True
            Else
                If Not value.Equals(_invoiceno) Then _isChanged = True
            End If


            If _isChanged Then

                ' A non-null invoice id must exist as an Inv_Invoice row unless the context is
                ' loading or __checkForeignExists is off.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Inv_Invoice)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Jobcard]", value))
                End If

                ' Dropping the cached Invoice keeps the object from pointing at the previous
                ' invoice after the id changes.
                _Invoice = Nothing
                _invoiceno = value
                PropertyHasChanged(FLD_INVOICENO)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazily resolved invoice, returning Nothing when invoiceno is unset.
    ''' </summary>
    <Browsable(True)>
    <JsonIgnore, IgnoreDataMember>
    Public Overridable ReadOnly Property Invoice() As Inv_Invoice
        Get
            If Not _invoiceno.HasValue Then Return Nothing
            If _Invoice Is Nothing Then
                If __AutoLoad Then
                    loadInvoice()
                Else
                    Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
                End If
            End If
            Return _Invoice
        End Get
    End Property

    Public ReadOnly Property invoiceno_NiceID As String
        Get
            If invoiceno Is Nothing Then Return Nothing
            Dim idVal = invoiceno
            Return idVal.ToString()
        End Get
    End Property

    Public Function isloadedInvoice() As Boolean
        If _Invoice Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadInvoice()
        _Invoice = Nothing
    End Sub

    ''' <summary>
    ''' Loads the invoice for _invoiceno. The cached flag selects LoadCached, and reload forces a
    ''' fresh Load even when a matching object is cached.
    ''' </summary>
    Public Sub loadInvoice(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadInvoice")
        End If
        If Not _invoiceno.HasValue Then
            _Invoice = Nothing
        Else
            If _Invoice Is Nothing OrElse reload OrElse (Not _Invoice Is Nothing AndAlso _Invoice.__primarykey <> _invoiceno) Then
                If cached Then
                    _Invoice = ddx.LoadCached(Of Inv_Invoice)(_invoiceno)
                Else
                    _Invoice = ddx.Load(Of Inv_Invoice)(_invoiceno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the invoice object and its id in one step. An object whose key equals the current id
    ''' changes the reference without a notification.
    ''' </summary>
    Public Sub setInvoice(ob As Inv_Invoice)
        Dim _isChanged As Boolean
        If isloadedInvoice() Then
            If Not Invoice Is ob Then
                _isChanged = True
            Else
                _Invoice = ob
                _isChanged = False
            End If
        Else
            _isChanged = True
        End If
        _Invoice = ob
        If ob Is Nothing Then
            _invoiceno = Nothing
        Else
            If _invoiceno.HasValue AndAlso _invoiceno = ob.__primarykey Then
                _isChanged = False
            Else
                _invoiceno = Convert.ToInt32(ob.__primarykey)
                _isChanged = True
            End If
        End If
        If _isChanged Then PropertyHasChanged(FLD_INVOICENO)
    End Sub

    ''' <summary>
    ''' Boolean flag with the same equality-based change test as internaljob.
    ''' </summary>
    <DataMember>
    Public Overridable Property istemplate() As Boolean
        Get
            Return _istemplate
        End Get
        Set(value As Boolean)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_ISTEMPLATE, value)

            'Boolean
            If Not _istemplate = value Then
                _isChanged = True
            End If


            If _isChanged Then
                _istemplate = value
                PropertyHasChanged(FLD_ISTEMPLATE)
            End If
        End Set
    End Property

    ''' <summary>
    ''' String column limited to 255 characters before PropertyModify is applied.
    ''' </summary>
    <DataMember>
    Public Overridable Property jobcardtype() As String
        Get
            Return _jobcardtype
        End Get
        Set(value As String)
            Dim _isChanged As Boolean = False

            ' Overlong input is cut to its first 255 characters and marked changed at once. For
            ' example, a 300-character value whose first 255 characters equal the stored text
            ' still raises a notification.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _isChanged = True
            End If
            value = PropertyModify(FLD_JOBCARDTYPE, value)

            'String
            If value Is Nothing Then
                If Not _jobcardtype Is Nothing Then
                    _isChanged = True
                End If
            Else
                ' String.Equals is ordinal and case-sensitive, so "Repair" replacing "repair"
                ' counts as a change.
                If Not value.Equals(_jobcardtype) Then _isChanged = True
            End If


            If _isChanged Then
                _jobcardtype = value
                PropertyHasChanged(FLD_JOBCARDTYPE)
            End If
        End Set
    End Property

    ''' <summary>
    ''' String column with no length limit; the null and ordinal-equality change test matches
    ''' jobcardtype.
    ''' </summary>
    <DataMember>
    Public Overridable Property memo() As String
        Get
            Return _memo
        End Get
        Set(value As String)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_MEMO, value)

            'String
            If value Is Nothing Then
                If Not _memo Is Nothing Then
                    _isChanged = True
                End If
            Else
                If Not value.Equals(_memo) Then _isChanged = True
            End If


            If _isChanged Then
                _memo = value
                PropertyHasChanged(FLD_MEMO)
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property namefetch() As String
        Get
            Return _namefetch
        End Get
        Set(value As String)
            Dim _isChanged As Boolean = False

            ' namefetch is capped at 100 characters. As with jobcardtype, truncation alone marks
            ' the value changed.
            If Not value Is Nothing AndAlso value.Length > 100 Then
                value = value.Substring(0, 100)
                _isChanged = True
            End If
            value = PropertyModify(FLD_NAMEFETCH, value)

            'String
            If value Is Nothing Then
                If Not _namefetch Is Nothing Then
                    _isChanged = True
                End If
            Else
                If Not value.Equals(_namefetch) Then _isChanged = True
            End If


            If _isChanged Then
                _namefetch = value
                PropertyHasChanged(FLD_NAMEFETCH)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Free-text column with no length limit, tracked by null check and ordinal equality.
    ''' </summary>
    <DataMember>
    Public Overridable Property note1() As String
        Get
            Return _note1
        End Get
        Set(value As String)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_NOTE1, value)

            'String
            If value Is Nothing Then
                If Not _note1 Is Nothing Then
                    _isChanged = True
                End If
            Else
                If Not value.Equals(_note1) Then _isChanged = True
            End If


            If _isChanged Then
                _note1 = value
                PropertyHasChanged(FLD_NOTE1)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second free-text column, handled the same way as note1.
    ''' </summary>
    <DataMember>
    Public Overridable Property note2() As String
        Get
            Return _note2
        End Get
        Set(value As String)
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_NOTE2, value)

            'String
            If value Is Nothing Then
                If Not _note2 Is Nothing Then
                    _isChanged = True
                End If
            Else
                If Not value.Equals(_note2) Then _isChanged = True
            End If


            If _isChanged Then
                _note2 = value
                PropertyHasChanged(FLD_NOTE2)
            End If
        End Set
    End Property

    ''' <summary>
    ''' CLIENT REFERENCE
    ''' </summary>
    <DataMember>
    Public Overridable Property orderclient() As String
        Get
            Return _orderclient
        End Get
        Set(value As String)
            Dim _isChanged As Boolean = False

            ' The client reference is capped at 50 characters. For example, a 60-character
            ' reference keeps its first 50 and always raises a notification.
            If Not value Is Nothing AndAlso value.Length > 50 Then
                value = value.Substring(0, 50)
                _isChanged = True
            End If
            value = PropertyModify(FLD_ORDERCLIENT, value)

            'String
            If value Is Nothing Then
                If Not _orderclient Is Nothing Then
                    _isChanged = True
                End If
            Else
                If Not value.Equals(_orderclient) Then _isChanged = True
            End If


            If _isChanged Then
                _orderclient = value
                PropertyHasChanged(FLD_ORDERCLIENT)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Foreign-key id for a C_Projects row, using the same 0-to-Nothing normalization and existence
    ''' check as the other ids.
    ''' </summary>
    <DataMember>
    Public Overridable Property projectno() As Integer?
        Get
            Return _projectno
        End Get
        Set(value As Integer?)
            If Not value.HasValue OrElse value.Value = 0 Then value = Nothing
            Dim _isChanged As Boolean = False

            value = PropertyModify(FLD_PROJECTNO, value)

            'Integer?
            If Not value.HasValue Then
                If _projectno.HasValue Then _isChanged = True
            Else
                If Not value.Equals(_projectno) Then _isChanged = True
            End If


            If _isChanged Then

                ' A non-null project id missing from C_Projects throws before anything is stored,
                ' unless the context is loading or __checkForeignExists is off.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Projects)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Jobcard]", value))
                End If

                ' Clears the cached _Project so no stale project object stays paired with the new
                ' id.
                _Project = Nothing
                _projectno = value
                PropertyHasChanged(FLD_PROJECTNO)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
