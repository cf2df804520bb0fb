' Maps one row of the ST_ORDER table to an object keyed by orderno, holding flags, dates, two
' notes, three money totals and eight optional foreign keys. Each public setter passes the value
' through PropertyModify and normalises it: a key of 0 becomes Nothing, strings are cut to length
' and money is clamped. It raises PropertyHasChanged only when the stored value really differs.
' Each foreign key has a lazily loaded companion object that is fetched through the _ddx context,
' dropped whenever the key changes and kept in step by its set method. Bulk state moves through
' _FromDictionary, _ToDictionary and _FromSQLReader, which write the backing fields directly and
' use the column name edit_user for the edit_userno property.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.Employee
Imports melredor.Supplier
Imports melredor.Common
Imports melredor.Jobcard_

Namespace DD.Stock
''' <summary>
''' All persisted properties share one setter shape. Adding a column therefore means adding a
''' backing field, a property, a _Fields entry, and matching branches in _FromDictionary,
''' _ToDictionary and _FromSQLReader. Any path left without its branch simply ignores that column.
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class St_Order
    Inherits DDbase


    ''' <summary>
    ''' Only the base constructor runs, so every backing field starts at its type default: keys are
    ''' Nothing, flags False, totals 0 and orderno 0 until a setter or loader fills them.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            ' __table, __primarykey and __pkcolname together tell DDbase which table and key
            ' column this object maps to.
            Return "ST_ORDER"
        End Get
    End Property

    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            ' Returns the Integer orderno boxed as Object to match the base signature.
            Return orderno
        End Get
        Set(value As Object)
            ' Assigning goes through the orderno setter, so the Object is converted to Integer at
            ' run time and throws if it cannot be. It still passes through PropertyModify and
            ' change tracking.
            orderno = value
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Must agree with the "orderno" key used by _FromDictionary, _ToDictionary and
            ' _FromSQLReader, or the key column and the stored field would drift apart.
            Return "orderno"
        End Get
    End Property

    Public ReadOnly Property orderno_NiceID As String
        Get
            ' Display form of the key. A new order that has not been assigned a number shows "0",
            ' because orderno is non-nullable and starts at 0.
            Return Me.orderno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Non-nullable, so no zero-to-Nothing rule applies here as it does for the foreign keys.
    ''' </summary>
    Private _orderno As Integer
    ''' <summary>
    ''' PrimaryKey  Getter / Setter: All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property orderno() As Integer
        Get
            Return _orderno
        End Get
        Set(value As Integer)
            Dim Changed As Boolean = False
            ' PropertyModify runs before the comparison, so whatever it returns is what gets
            ' compared and stored.
            value = PropertyModify("orderno", value)

            ' Comparing against the stored value means assigning the same number again raises no
            ' PropertyHasChanged.
            If _orderno <> value Then Changed = True

            If Changed = True Then
                _orderno = value
                ' Raised only after the field is updated, so listeners that read orderno see the
                ' new value.
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing means no linked employee. The setter never stores 0, although the dictionary and
    ''' reader paths can.
    ''' </summary>
    Private _edit_userno As Integer?
    ''' <summary>
    ''' Foreign Key to Employees Getter/Setter. Is Persisted if value set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property edit_userno() As Integer?
        Get
            Return _edit_userno
        End Get
        Set(value As Integer?)
            ' A key of 0 is treated as no link. When value is Nothing the comparison yields
            ' Nothing, which If treats as False, so Nothing passes through. For example, assigning
            ' 0 while Nothing is already stored raises no event.
            If value = 0 Then
                value = Nothing
            End If
            Dim Changed As Boolean = False
            value = PropertyModify("edit_userno", value)

            ' Nullable values need two branches. Nothing against a stored key counts as a change,
            ' while Equals on a Nullable compares the wrapped integers, so 7 against a stored 7 is
            ' no change.
            If value Is Nothing Then
                If _edit_userno IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_edit_userno) Then Changed = True
            End If

            If Changed = True Then
                ' The existence query runs only when a context is attached, the new key is not
                ' Nothing and the loading / __checkForeignExists condition holds. Clearing a key
                ' never queries the database.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                        ' Throwing here leaves the old key and any loaded Employees object
                        ' untouched, because the assignments below have not run yet.
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [St_Order]", value))
                    End If
                End If
                ' The held employee is dropped before the key changes, so Edit_User cannot return
                ' the employee for the previous key. The next read reloads it.
                _Edit_User = Nothing
                _edit_userno = value
                ' The event name is the key property; no separate event is raised for Edit_User.
                PropertyHasChanged("edit_userno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the loaded instance of related object Employees as retrieved by Setter or Loader.
    ''' </summary>
    Private _Edit_User As Global.melredor.Employee.Employees = Nothing

    ''' <summary>
    ''' Object Getter/Loader for Employees.Employees To circumvent additional parameters, _ddx context is used. Not persisted.
    ''' </summary>
    <JsonIgnore()> _
    <Browsable(True)> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Edit_User() As Global.melredor.Employee.Employees
        Get
            ' With no key, the getter returns Nothing without touching the context or __AutoLoad.
            If _edit_userno Is Nothing Then
                Return Nothing
            End If

            ' Lazy load. Only an empty cache triggers loading, so a held object is returned as is,
            ' without checking its key against edit_userno.
            If _Edit_User Is Nothing Then
                If __AutoLoad Then
                    ' If no context is attached, loadEdit_User returns quietly under __AutoLoad,
                    ' so this getter can return Nothing even with a key set. For example,
                    ' edit_userno = 12, _ddx Nothing and __AutoLoad True give Nothing.
                    loadEdit_User()
                Else
                    ' With __AutoLoad off, callers must call loadEdit_User first. Reading the
                    ' property otherwise throws, even though the key is set.
                    Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                End If
            End If
            Return _Edit_User
        End Get
    End Property

    Public ReadOnly Property edit_userno_NiceID As String
        Get
            ' Reads through the public getter, so the text is the key number, for example "12", or
            ' Nothing when unlinked.
            If edit_userno Is Nothing Then
                Return Nothing
            End If
            Return edit_userno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Loads related object Employees into _Edit_User using the _ddx context.
    ''' </summary>
    ''' <param name="reload">If true, forces reloading of relation.</param>
    Public Sub loadEdit_User(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' Copies the context into a local once, so the checks and the load below use the same
        ' reference.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Under __AutoLoad a missing context is not an error. The method returns and leaves
            ' _Edit_User as it was.
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadEdit_User")
            End If
        End If
        ' No key means no related object, so any held employee is discarded.
        If _edit_userno Is Nothing Then
            _Edit_User = Nothing
        Else
            ' Fetches when nothing is held, when reload is True, or when the held object's
            ' __primarykey no longer equals the key. Otherwise the existing instance is kept and
            ' no query runs.
            If _Edit_User Is Nothing OrElse reload = True OrElse (_Edit_User IsNot Nothing AndAlso _Edit_User.__primarykey <> _edit_userno) Then
                ' cached picks ddx.LoadCached instead of ddx.Load; both receive the nullable key
                ' as it stands.
                If cached Then
                    _Edit_User = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_edit_userno)
                Else
                    _Edit_User = ddx.Load(Of Global.melredor.Employee.Employees)(_edit_userno)
                End If
            End If
        End If
    End Sub

    Public Function isloadedEdit_User() As Boolean
        ' Reports only whether an object is held, not whether the key is set. A key of 12 with
        ' nothing loaded gives False.
        If _Edit_User Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadEdit_User()
        ' Drops the held object but keeps edit_userno, so the next Edit_User read reloads or
        ' throws depending on __AutoLoad. No event fires, because nothing persisted changed.
        _Edit_User = Nothing
    End Sub

    ''' <summary>
    ''' Sets related object Employees to _Edit_User and sets the value for edit_userno.
    ''' </summary>
    ''' <param name="ob">Employee object to assign, or Nothing to unassign</param>
    Public Sub setEdit_User(ob As Global.melredor.Employee.Employees)
        Dim propertychanged As Boolean
        ' Assumes a change unless an object is already loaded.
        If isloadedEdit_User() Then
            ' This is a reference comparison. A different instance with the same key still counts
            ' as a change here, but the key check below can reset it to False.
            propertychanged = (Me.Edit_User IsNot ob)
        Else
            propertychanged = True
        End If

        ' The object is stored before the key. Unlike the edit_userno setter, this path skips
        ' PropertyModify, the 0-to-Nothing rule and the existence check.
        _Edit_User = ob
        ' Unassigning clears the key and keeps whatever propertychanged was computed above.
        If ob Is Nothing Then
            _edit_userno = Nothing
        ElseIf _edit_userno IsNot Nothing AndAlso _edit_userno = ob.__primarykey Then
            ' Same key as the given object means no event, even if a different instance was just
            ' swapped in. For example, with 12 stored, an employee whose key is 12 replaces the
            ' cached object silently.
            propertychanged = False
        Else
            ' Convert.ToInt32 turns the Object key into an Integer. A key that cannot be converted
            ' throws after _Edit_User has already been replaced.
            _edit_userno = Convert.ToInt32(ob.__primarykey)
            propertychanged = True
        End If
        If propertychanged Then
            ' Raised under the key name, so listeners watching edit_userno see changes made both
            ' through the setter and through setEdit_User.
            PropertyHasChanged("edit_userno")
        End If
    End Sub

    ''' <summary>
    ''' A second employee link, independent of edit_userno. Both point at Employees but keep
    ''' separate keys and caches.
    ''' </summary>
    Private _empno As Integer?
    ''' <summary>
    ''' Foreign Key to Employees Getter/Setter. Is Persisted if value set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property empno() As Integer?
        Get
            Return _empno
        End Get
        Set(value As Integer?)
            ' 0 becomes Nothing, so the setter never leaves empno at 0. Assigning Nothing passes
            ' through because the comparison yields Nothing.
            If value = 0 Then
                value = Nothing
            End If
            Dim Changed As Boolean = False
            value = PropertyModify("empno", value)

            If value Is Nothing Then
                If _empno IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_empno) Then Changed = True
            End If

            If Changed = True Then
                ' Same guard as edit_userno: no query for Nothing, and no query without a context.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                        ' The error text names EMPLOYEES and St_Order. Nothing has been changed
                        ' when it is thrown.
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [St_Order]", value))
                    End If
                End If
                ' Clearing _Emp before storing the key keeps Emp from returning the employee that
                ' belonged to the old empno.
                _Emp = Nothing
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the loaded instance of related object Employees as retrieved by Setter or Loader.
    ''' </summary>
    Private _Emp As Global.melredor.Employee.Employees = Nothing

    ''' <summary>
    ''' Object Getter/Loader for Employees.Employees To circumvent additional parameters, _ddx context is used. Not persisted.
    ''' </summary>
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    <Browsable(True)> _
    Public Overridable ReadOnly Property Emp() As Global.melredor.Employee.Employees
        Get
            ' Returns Nothing for an unlinked order without loading anything.
            If _empno Is Nothing Then
                Return Nothing
            End If

            ' Loads only on an empty cache. A held Emp is returned even if empno was changed
            ' through _FromDictionary or _FromSQLReader, which do not clear it.
            If _Emp Is Nothing Then
                If __AutoLoad Then
                    loadEmp()
                Else
                    ' Raised when __AutoLoad is off and loadEmp was not called first.
                    Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If
            Return _Emp
        End Get
    End Property

    Public ReadOnly Property empno_NiceID As String
        Get
            If empno Is Nothing Then
                Return Nothing
            End If
            Return empno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Loads related object Employees into _Emp using the _ddx context.
    ''' </summary>
    ''' <param name="reload">If true, forces reloading of relation.</param>
    Public Sub loadEmp(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' Same flow as loadEdit_User, but it fills _Emp from empno.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadEmp")
            End If
        End If
        If _empno Is Nothing Then
            _Emp = Nothing
        Else
            ' Key mismatch, reload or an empty cache triggers a fetch. This is how a stale _Emp
            ' left by the bulk loaders gets replaced.
            If _Emp Is Nothing OrElse reload = True OrElse (_Emp IsNot Nothing AndAlso _Emp.__primarykey <> _empno) Then
                If cached Then
                    _Emp = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_empno)
                Else
                    _Emp = ddx.Load(Of Global.melredor.Employee.Employees)(_empno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when an Employees object is held for empno.
    ''' </summary>
    Public Function isloadedEmp() As Boolean
        If _Emp Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Keeps empno. Only the cached object goes.
    ''' </summary>
    Public Sub unloadEmp()
        _Emp = Nothing
    End Sub

    ''' <summary>
    ''' Sets related object Employees to _Emp and sets the value for empno.
    ''' </summary>
    ''' <param name="ob">Employee object to assign, or Nothing to unassign</param>
    Public Sub setEmp(ob As Global.melredor.Employee.Employees)
        ' A not-yet-loaded relation always starts as changed.
        Dim propertychanged As Boolean
        If isloadedEmp() Then
            propertychanged = (Me.Emp IsNot ob)
        Else
            propertychanged = True
        End If

        _Emp = ob
        If ob Is Nothing Then
            _empno = Nothing
        ElseIf _empno IsNot Nothing AndAlso _empno = ob.__primarykey Then
            propertychanged = False
        Else
            ' Stores the converted key without the existence check or PropertyModify that the
            ' empno setter applies.
            _empno = Convert.ToInt32(ob.__primarykey)
            propertychanged = True
        End If
        If propertychanged Then
            ' Raises the empno event, not an Emp event.
            PropertyHasChanged("empno")
        End If
    End Sub

    ''' <summary>
    ''' Non-nullable flag. The bulk loaders turn a database null into False.
    ''' </summary>
    Private _is_arrived As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_arrived() As Boolean
        Get
            Return _is_arrived
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            ' Flag setters only pass the value through PropertyModify and compare it. No other
            ' field is read or changed.
            value = PropertyModify("is_arrived", value)

            ' Assigning the same value again raises no event.
            If _is_arrived <> value Then Changed = True

            If Changed = True Then
                _is_arrived = value
                PropertyHasChanged("is_arrived")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored independently of is_arrived. No setter here keeps the two flags consistent with each
    ''' other.
    ''' </summary>
    Private _is_arrived_partial As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_arrived_partial() As Boolean
        Get
            Return _is_arrived_partial
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("is_arrived_partial", value)

            If _is_arrived_partial <> value Then Changed = True

            If Changed = True Then
                _is_arrived_partial = value
                PropertyHasChanged("is_arrived_partial")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set independently of ordered_date. Setting one does not fill or clear the other.
    ''' </summary>
    Private _is_ordered As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_ordered() As Boolean
        Get
            Return _is_ordered
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("is_ordered", value)

            If _is_ordered <> value Then Changed = True

            If Changed = True Then
                _is_ordered = value
                PropertyHasChanged("is_ordered")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter cuts this to 200 characters. _FromDictionary and _FromSQLReader store whatever
    ''' length they are given.
    ''' </summary>
    Private _note As String
    ''' <summary>
    ''' Is Persisted if value set. All fields are persisted, and nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property note() As String
        Get
            Return _note
        End Get
        Set(value As String)
            Dim Changed As Boolean = False
            If value IsNot Nothing Then
                ' Example: a 250-character string keeps only its first 200 characters.
                If value.Length > 200 Then
                    value = value.Substring(0, 200)
                    ' Changed is forced here, so a cut value raises the event even when its first
                    ' 200 characters equal the stored note. The later comparison cannot undo this.
                    Changed = True
                End If
            End If
            ' PropertyModify sees the already cut text.
            value = PropertyModify("note", value)

            If value Is Nothing Then
                If _note IsNot Nothing Then Changed = True
            Else
                ' String.Equals is ordinal and case-sensitive, so changing "Ok" to "OK" counts as
                ' a change.
                If Not value.Equals(_note) Then Changed = True
            End If

            If Changed = True Then
                _note = value
                PropertyHasChanged("note")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable; Nothing means no order date recorded.
    ''' </summary>
    Private _ordered_date As DateTime?
    ''' <summary>
    ''' Is Persisted if value set. All fields are persisted, and nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property ordered_date() As DateTime?
        Get
            Return _ordered_date
        End Get
        Set(value As DateTime?)
            Dim Changed As Boolean = False
            value = PropertyModify("ordered_date", value)

            If value Is Nothing Then
                If _ordered_date IsNot Nothing Then Changed = True
            Else
                ' DateTime equality compares ticks only, so two values with the same ticks but a
                ' different Kind count as equal and raise no event.
                If Not value.Equals(_ordered_date) Then Changed = True
            End If

            If Changed = True Then
                _ordered_date = value
                PropertyHasChanged("ordered_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links to a Crmaster record. The existence check below and the loader use that type.
    ''' </summary>
    Private _supplierno As Integer?
    ''' <summary>
    ''' Foreign Key to Crmaster Getter/Setter. Is Persisted if value set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property supplierno() As Integer?
        Get
            Return _supplierno
        End Get
        Set(value As Integer?)
            If value = 0 Then
                value = Nothing
            End If
            Dim Changed As Boolean = False
            value = PropertyModify("supplierno", value)

            If value Is Nothing Then
                If _supplierno IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_supplierno) Then Changed = True
            End If

            If Changed = True Then
                ' Only a non-null key with a context attached is looked up. Setting Nothing or 0
                ' always succeeds.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Supplier.Crmaster)(value) Then
                        ' Thrown before any field changes, so the previous supplierno and Supplier
                        ' survive.
                        Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [St_Order]", value))
                    End If
                End If
                ' Forces the next Supplier read to fetch the record for the new key.
                _Supplier = Nothing
                _supplierno = value
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the loaded instance of related object Crmaster as retrieved by Setter or Loader.
    ''' </summary>
    Private _Supplier As melredor.Supplier.Crmaster = Nothing

    ''' <summary>
    ''' Object Getter/Loader for Supplier.Crmaster To circumvent additional parameters, _ddx context is used. Not persisted.
    ''' </summary>
    <IgnoreDataMember()> _
    <Browsable(True)> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Supplier() As melredor.Supplier.Crmaster
        Get
            ' An unlinked order yields Nothing and triggers no load.
            If _supplierno Is Nothing Then
                Return Nothing
            End If

            ' An empty cache plus __AutoLoad loads; an empty cache without __AutoLoad throws.
            If _Supplier Is Nothing Then
                If __AutoLoad Then
                    loadSupplier()
                Else
                    Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                End If
            End If
            Return _Supplier
        End Get
    End Property

    Public ReadOnly Property supplierno_NiceID As String
        Get
            If supplierno Is Nothing Then
                Return Nothing
            End If
            Return supplierno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Loads related object Crmaster into _Supplier using the _ddx context.
    ''' </summary>
    ''' <param name="reload">If true, forces reloading of relation.</param>
    Public Sub loadSupplier(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' Under __AutoLoad, a missing context makes this a silent no-op, so Supplier can stay
        ' Nothing while supplierno is set.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadSupplier")
            End If
        End If
        If _supplierno Is Nothing Then
            _Supplier = Nothing
        Else
            ' Refetches on request, on an empty cache, or when the held Crmaster carries a
            ' different key.
            If _Supplier Is Nothing OrElse reload = True OrElse (_Supplier IsNot Nothing AndAlso _Supplier.__primarykey <> _supplierno) Then
                If cached Then
                    _Supplier = ddx.LoadCached(Of melredor.Supplier.Crmaster)(_supplierno)
                Else
                    _Supplier = ddx.Load(Of melredor.Supplier.Crmaster)(_supplierno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when a Crmaster object is held for this order.
    ''' </summary>
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Forgets the loaded Crmaster; supplierno is kept.
    ''' </summary>
    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub

    ''' <summary>
    ''' Sets related object Crmaster to _Supplier and sets the value for supplierno.
    ''' </summary>
    ''' <param name="ob">Crmaster object to assign, or Nothing to unassign</param>
    Public Sub setSupplier(ob As melredor.Supplier.Crmaster)
        ' Compares by instance only when a supplier is loaded; otherwise it assumes a change.
        Dim propertychanged As Boolean
        If isloadedSupplier() Then
            propertychanged = (Me.Supplier IsNot ob)
        Else
            propertychanged = True
        End If

        _Supplier = ob
        If ob Is Nothing Then
            _supplierno = Nothing
        ElseIf _supplierno IsNot Nothing AndAlso _supplierno = ob.__primarykey Then
            propertychanged = False
        Else
            ' Bypasses the supplierno setter, so no existence query is made even when the context
            ' would check one.
            _supplierno = Convert.ToInt32(ob.__primarykey)
            propertychanged = True
        End If
        If propertychanged Then
            PropertyHasChanged("supplierno")
        End If
    End Sub

    ''' <summary>
    ''' Money total, kept within the MaxValuePrecisionScale(12, 2) and MinValuePrecisionScale(12, 2)
    ''' bounds by the setter.
    ''' </summary>
    Private _total_exc As Decimal
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property total_exc() As Decimal
        Get
            Return _total_exc
        End Get
        Set(value As Decimal)
            Dim Changed As Boolean = False
            ' A value above the bound is replaced by the bound itself. Assigning an oversize value
            ' twice therefore raises only one event.
            If value > (MaxValuePrecisionScale(12, 2)) Then
                ' When _ddx._loading is non-zero, the clamp is skipped and the raw value goes on
                ' to PropertyModify.
                If (_ddx Is Nothing OrElse _ddx._loading = 0) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' The lower bound follows the same rule as the upper one.
            If value < (MinValuePrecisionScale(12, 2)) Then
                If (_ddx Is Nothing OrElse _ddx._loading = 0) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            ' PropertyModify sees the clamped value.
            value = PropertyModify("total_exc", value)

            ' Decimal equality is numeric, so assigning 10.00 over a stored 10.0 counts as equal
            ' and raises nothing.
            If _total_exc <> value Then Changed = True

            If Changed = True Then
                _total_exc = value
                PropertyHasChanged("total_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored independently of total_exc and vat_amount. Nothing in this class derives one total
    ''' from the others.
    ''' </summary>
    Private _total_inc As Decimal
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property total_inc() As Decimal
        Get
            Return _total_inc
        End Get
        Set(value As Decimal)
            Dim Changed As Boolean = False
            ' Same clamp as total_exc, also skipped while _ddx._loading is non-zero.
            If value > (MaxValuePrecisionScale(12, 2)) Then
                If (_ddx Is Nothing OrElse _ddx._loading = 0) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < (MinValuePrecisionScale(12, 2)) Then
                If (_ddx Is Nothing OrElse _ddx._loading = 0) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("total_inc", value)

            If _total_inc <> value Then Changed = True

            If Changed = True Then
                _total_inc = value
                PropertyHasChanged("total_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A third independent total. The class never checks it against total_inc minus total_exc.
    ''' </summary>
    Private _vat_amount As Decimal
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property vat_amount() As Decimal
        Get
            Return _vat_amount
        End Get
        Set(value As Decimal)
            Dim Changed As Boolean = False
            ' Clamped with the same bounds as the other totals.
            If value > (MaxValuePrecisionScale(12, 2)) Then
                If (_ddx Is Nothing OrElse _ddx._loading = 0) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < (MinValuePrecisionScale(12, 2)) Then
                If (_ddx Is Nothing OrElse _ddx._loading = 0) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("vat_amount", value)

            If _vat_amount <> value Then Changed = True

            If Changed = True Then
                _vat_amount = value
                PropertyHasChanged("vat_amount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links to a C_Branches record; 0 and Nothing both mean no branch.
    ''' </summary>
    Private _branchno As Integer?
    ''' <summary>
    ''' Foreign Key to C_Branches Getter/Setter. Is Persisted if value set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property branchno() As Integer?
        Get
            Return _branchno
        End Get
        Set(value As Integer?)
            If value = 0 Then
                value = Nothing
            End If
            Dim Changed As Boolean = False
            value = PropertyModify("branchno", value)

            If value Is Nothing Then
                If _branchno IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_branchno) Then Changed = True
            End If

            If Changed = True Then
                ' The existence check uses C_Branches and runs only for a non-null key with a
                ' context attached.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [St_Order]", value))
                    End If
                End If
                ' Drops the cached branch, so the next Branch read fetches the one for the new
                ' key.
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the loaded instance of related object C_Branches as retrieved by Setter or Loader.
    ''' </summary>
    Private _Branch As Global.melredor.Common.C_Branches = Nothing

    ''' <summary>
    ''' Object Getter/Loader for Common.C_Branches To circumvent additional parameters, _ddx context is used. Not persisted.
    ''' </summary>
    <Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Branch() As Global.melredor.Common.C_Branches
        Get
            ' No key means Nothing, without consulting __AutoLoad.
            If _branchno Is Nothing Then
                Return Nothing
            End If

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

    Public ReadOnly Property branchno_NiceID As String
        Get
            If branchno Is Nothing Then
                Return Nothing
            End If
            Return branchno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Loads related object C_Branches into _Branch using the _ddx context.
    ''' </summary>
    ''' <param name="reload">If true, forces reloading of relation.</param>
    Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' Loads into _Branch through the same context rules as the other loaders.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
        End If
        If _branchno Is Nothing Then
            _Branch = Nothing
        Else
            ' Keeps the held branch unless it is missing, reload is requested, or its key differs
            ' from branchno.
            If _Branch Is Nothing OrElse reload = True OrElse (_Branch IsNot Nothing AndAlso _Branch.__primarykey <> _branchno) Then
                If cached Then
                    _Branch = ddx.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
                Else
                    _Branch = ddx.Load(Of Global.melredor.Common.C_Branches)(_branchno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only reports whether a C_Branches object is held.
    ''' </summary>
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Leaves branchno as it is.
    ''' </summary>
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub

    ''' <summary>
    ''' Sets related object C_Branches to _Branch and sets the value for branchno.
    ''' </summary>
    ''' <param name="ob">C_Branches object to assign, or Nothing to unassign</param>
    Public Sub setBranch(ob As Global.melredor.Common.C_Branches)
        ' Starts by assuming a change unless a branch is already loaded.
        Dim propertychanged As Boolean
        If isloadedBranch() Then
            propertychanged = (Me.Branch IsNot ob)
        Else
            propertychanged = True
        End If

        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        ElseIf _branchno IsNot Nothing AndAlso _branchno = ob.__primarykey Then
            propertychanged = False
        Else
            ' Takes the key from the branch object without an existence check.
            _branchno = Convert.ToInt32(ob.__primarykey)
            propertychanged = True
        End If
        If propertychanged Then
            PropertyHasChanged("branchno")
        End If
    End Sub

    ''' <summary>
    ''' Nullable date. Nothing in this class relates it to ordered_date.
    ''' </summary>
    Private _estimated_time_arrival As DateTime?
    ''' <summary>
    ''' Is Persisted if value set. All fields are persisted, and nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property estimated_time_arrival() As DateTime?
        Get
            Return _estimated_time_arrival
        End Get
        Set(value As DateTime?)
            Dim Changed As Boolean = False
            value = PropertyModify("estimated_time_arrival", value)

            If value Is Nothing Then
                If _estimated_time_arrival IsNot Nothing Then Changed = True
            Else
                ' Compared by ticks through Nullable Equals. Setting the same moment again raises
                ' no event.
                If Not value.Equals(_estimated_time_arrival) Then Changed = True
            End If

            If Changed = True Then
                _estimated_time_arrival = value
                PropertyHasChanged("estimated_time_arrival")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain flag. No logic here depends on it.
    ''' </summary>
    Private _is_supporting_docs_received As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_supporting_docs_received() As Boolean
        Get
            Return _is_supporting_docs_received
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("is_supporting_docs_received", value)

            If _is_supporting_docs_received <> value Then Changed = True

            If Changed = True Then
                _is_supporting_docs_received = value
                PropertyHasChanged("is_supporting_docs_received")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No setter relates is_cancelled to the other status flags, so any combination with
    ''' is_approved or is_ordered can be stored.
    ''' </summary>
    Private _is_cancelled As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_cancelled() As Boolean
        Get
            Return _is_cancelled
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("is_cancelled", value)

            If _is_cancelled <> value Then Changed = True

            If Changed = True Then
                _is_cancelled = value
                PropertyHasChanged("is_cancelled")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Independent of is_cancelled; both can be True at once.
    ''' </summary>
    Private _is_approved As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_approved() As Boolean
        Get
            Return _is_approved
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("is_approved", value)

            If _is_approved <> value Then Changed = True

            If Changed = True Then
                _is_approved = value
                PropertyHasChanged("is_approved")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links to a C_Projects record; 0 is turned into Nothing.
    ''' </summary>
    Private _projectno As Integer?
    ''' <summary>
    ''' Foreign Key to C_Projects Getter/Setter. Is Persisted if value set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property projectno() As Integer?
        Get
            Return _projectno
        End Get
        Set(value As Integer?)
            If value = 0 Then
                value = Nothing
            End If
            Dim Changed As Boolean = False
            value = PropertyModify("projectno", value)

            If value Is Nothing Then
                If _projectno IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_projectno) Then Changed = True
            End If

            If Changed = True Then
                ' C_Projects existence is checked only under the same context, key and loading
                ' conditions as the other keys.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Projects)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [St_Order]", value))
                    End If
                End If
                ' Ensures Project is refetched for the new projectno.
                _Project = Nothing
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the loaded instance of related object C_Projects as retrieved by Setter or Loader.
    ''' </summary>
    Private _Project As Global.melredor.Common.C_Projects = Nothing

    ''' <summary>
    ''' Object Getter/Loader for Common.C_Projects To circumvent additional parameters, _ddx context is used. Not persisted.
    ''' </summary>
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    <Browsable(True)> _
    Public Overridable ReadOnly Property Project() As Global.melredor.Common.C_Projects
        Get
            ' Returns Nothing for orders with no project.
            If _projectno Is Nothing Then
                Return Nothing
            End If

            If _Project Is Nothing Then
                If __AutoLoad Then
                    loadProject()
                Else
                    Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
            Return _Project
        End Get
    End Property

    Public ReadOnly Property projectno_NiceID As String
        Get
            If projectno Is Nothing Then
                Return Nothing
            End If
            Return projectno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Loads related object C_Projects into _Project using the _ddx context.
    ''' </summary>
    ''' <param name="reload">If true, forces reloading of relation.</param>
    Public Sub loadProject(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' When no context is attached, it either returns quietly (__AutoLoad) or throws.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadProject")
            End If
        End If
        If _projectno Is Nothing Then
            _Project = Nothing
        Else
            ' Decides between keeping and refetching _Project, using the same three conditions as
            ' the other loaders.
            If _Project Is Nothing OrElse reload = True OrElse (_Project IsNot Nothing AndAlso _Project.__primarykey <> _projectno) Then
                If cached Then
                    _Project = ddx.LoadCached(Of Global.melredor.Common.C_Projects)(_projectno)
                Else
                    _Project = ddx.Load(Of Global.melredor.Common.C_Projects)(_projectno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when a C_Projects object is held.
    ''' </summary>
    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Drops the cached project only.
    ''' </summary>
    Public Sub unloadProject()
        _Project = Nothing
    End Sub

    ''' <summary>
    ''' Sets related object C_Projects to _Project and sets the value for projectno.
    ''' </summary>
    ''' <param name="ob">C_Projects object to assign, or Nothing to unassign</param>
    Public Sub setProject(ob As Global.melredor.Common.C_Projects)
        ' Defaults to a change when no project is loaded yet.
        Dim propertychanged As Boolean
        If isloadedProject() Then
            propertychanged = (Me.Project IsNot ob)
        Else
            propertychanged = True
        End If

        _Project = ob
        If ob Is Nothing Then
            _projectno = Nothing
        ElseIf _projectno IsNot Nothing AndAlso _projectno = ob.__primarykey Then
            propertychanged = False
        Else
            ' Converts the project key to Integer; a non-convertible key throws after _Project was
            ' replaced.
            _projectno = Convert.ToInt32(ob.__primarykey)
            propertychanged = True
        End If
        If propertychanged Then
            PropertyHasChanged("projectno")
        End If
    End Sub

    ''' <summary>
    ''' The setter limits this to 4000 characters; the bulk loaders do not.
    ''' </summary>
    Private _internalnote As String
    ''' <summary>
    ''' Is Persisted if value set. All fields are persisted, and nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property internalnote() As String
        Get
            Return _internalnote
        End Get
        Set(value As String)
            Dim Changed As Boolean = False
            If value IsNot Nothing Then
                ' Example: a 5000-character text keeps its first 4000 characters.
                If value.Length > 4000 Then
                    value = value.Substring(0, 4000)
                    ' The cut forces a change event even if the shortened text matches the stored
                    ' value.
                    Changed = True
                End If
            End If
            ' PropertyModify receives the shortened text.
            value = PropertyModify("internalnote", value)

            If value Is Nothing Then
                If _internalnote IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_internalnote) Then Changed = True
            End If

            If Changed = True Then
                _internalnote = value
                PropertyHasChanged("internalnote")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain flag with no meaning assigned in this class. It is stored and loaded like the other
    ''' flags.
    ''' </summary>
    Private _custom_bool1 As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_bool1() As Boolean
        Get
            Return _custom_bool1
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("custom_bool1", value)

            If _custom_bool1 <> value Then Changed = True

            If Changed = True Then
                _custom_bool1 = value
                PropertyHasChanged("custom_bool1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same handling as custom_bool1.
    ''' </summary>
    Private _custom_bool2 As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_bool2() As Boolean
        Get
            Return _custom_bool2
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("custom_bool2", value)

            If _custom_bool2 <> value Then Changed = True

            If Changed = True Then
                _custom_bool2 = value
                PropertyHasChanged("custom_bool2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same handling as custom_bool1.
    ''' </summary>
    Private _custom_bool3 As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property custom_bool3() As Boolean
        Get
            Return _custom_bool3
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("custom_bool3", value)

            If _custom_bool3 <> value Then Changed = True

            If Changed = True Then
                _custom_bool3 = value
                PropertyHasChanged("custom_bool3")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No setter links this flag to is_ordered or any other field.
    ''' </summary>
    Private _is_rfq As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_rfq() As Boolean
        Get
            Return _is_rfq
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("is_rfq", value)

            If _is_rfq <> value Then Changed = True

            If Changed = True Then
                _is_rfq = value
                PropertyHasChanged("is_rfq")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links to a Stock_Warehouse record; 0 is turned into Nothing.
    ''' </summary>
    Private _warehouseno As Integer?
    ''' <summary>
    ''' Foreign Key to Stock_Warehouse Getter/Setter. Is Persisted if value set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property warehouseno() As Integer?
        Get
            Return _warehouseno
        End Get
        Set(value As Integer?)
            If value = 0 Then
                value = Nothing
            End If
            Dim Changed As Boolean = False
            value = PropertyModify("warehouseno", value)

            If value Is Nothing Then
                If _warehouseno IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_warehouseno) Then Changed = True
            End If

            If Changed = True Then
                ' The warehouse is checked against Stock_Warehouse only when a context is attached
                ' and the key is not Nothing.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Order]", value))
                    End If
                End If
                ' Clears the cached warehouse so Warehouse reloads for the new key.
                _Warehouse = Nothing
                _warehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the loaded instance of related object Stock_Warehouse as retrieved by Setter or Loader.
    ''' </summary>
    Private _Warehouse As Global.melredor.Stock.Stock_Warehouse = Nothing

    ''' <summary>
    ''' Object Getter/Loader for Stock_Warehouse To circumvent additional parameters, _ddx context is used. Not persisted.
    ''' </summary>
    <Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Warehouse() As Global.melredor.Stock.Stock_Warehouse
        Get
            ' No key means Nothing, with no load attempted.
            If _warehouseno Is Nothing Then
                Return Nothing
            End If

            If _Warehouse Is Nothing Then
                If __AutoLoad Then
                    loadWarehouse()
                Else
                    Throw New Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
                End If
            End If
            Return _Warehouse
        End Get
    End Property

    Public ReadOnly Property warehouseno_NiceID As String
        Get
            If warehouseno Is Nothing Then
                Return Nothing
            End If
            Return warehouseno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Loads related object Stock_Warehouse into _Warehouse using the _ddx context.
    ''' </summary>
    ''' <param name="reload">If true, forces reloading of relation.</param>
    Public Sub loadWarehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' Context handling matches the other loaders.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadWarehouse")
            End If
        End If
        If _warehouseno Is Nothing Then
            _Warehouse = Nothing
        Else
            ' Refetches on request, on an empty cache, or on a key mismatch.
            If _Warehouse Is Nothing OrElse reload = True OrElse (_Warehouse IsNot Nothing AndAlso _Warehouse.__primarykey <> _warehouseno) Then
                If cached Then
                    _Warehouse = ddx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
                Else
                    _Warehouse = ddx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when a Stock_Warehouse is held.
    ''' </summary>
    Public Function isloadedWarehouse() As Boolean
        If _Warehouse Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The key survives; only the cached object is dropped.
    ''' </summary>
    Public Sub unloadWarehouse()
        _Warehouse = Nothing
    End Sub

    ''' <summary>
    ''' Sets related object Stock_Warehouse to _Warehouse and sets the value for warehouseno.
    ''' </summary>
    ''' <param name="ob">Stock_Warehouse object to assign, or Nothing to unassign</param>
    Public Sub setWarehouse(ob As Global.melredor.Stock.Stock_Warehouse)
        ' Treats an unloaded relation as changed.
        Dim propertychanged As Boolean
        If isloadedWarehouse() Then
            propertychanged = (Me.Warehouse IsNot ob)
        Else
            propertychanged = True
        End If

        _Warehouse = ob
        If ob Is Nothing Then
            _warehouseno = Nothing
        ElseIf _warehouseno IsNot Nothing AndAlso _warehouseno = ob.__primarykey Then
            propertychanged = False
        Else
            ' Takes the warehouse key without an existence check or PropertyModify.
            _warehouseno = Convert.ToInt32(ob.__primarykey)
            propertychanged = True
        End If
        If propertychanged Then
            PropertyHasChanged("warehouseno")
        End If
    End Sub

    ''' <summary>
    ''' Nothing in this class fills created_date; it stays Nothing until set or loaded.
    ''' </summary>
    Private _created_date As DateTime?
    ''' <summary>
    ''' Is Persisted if value set. All fields are persisted, and nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property created_date() As DateTime?
        Get
            Return _created_date
        End Get
        Set(value As DateTime?)
            Dim Changed As Boolean = False
            value = PropertyModify("created_date", value)

            If value Is Nothing Then
                If _created_date IsNot Nothing Then Changed = True
            Else
                ' Same-tick values are equal, so resetting the same timestamp raises no event.
                If Not value.Equals(_created_date) Then Changed = True
            End If

            If Changed = True Then
                _created_date = value
                PropertyHasChanged("created_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links to a Dbmaster record; 0 and Nothing both mean unlinked.
    ''' </summary>
    Private _brisavex_customerno As Integer?
    ''' <summary>
    ''' Foreign Key to Dbmaster Getter/Setter. Is Persisted if value set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property brisavex_customerno() As Integer?
        Get
            Return _brisavex_customerno
        End Get
        Set(value As Integer?)
            If value = 0 Then
                value = Nothing
            End If
            Dim Changed As Boolean = False
            value = PropertyModify("brisavex_customerno", value)

            If value Is Nothing Then
                If _brisavex_customerno IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_brisavex_customerno) Then Changed = True
            End If

            If Changed = True Then
                ' The Dbmaster existence check uses the same guard as the other foreign keys.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(value) Then
                        ' The message names DBMASTER. It is thrown before the old key is replaced.
                        Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [St_Order]", value))
                    End If
                End If
                ' Forces a reload of Brisavex_Customer for the new key.
                _Brisavex_Customer = Nothing
                _brisavex_customerno = value
                PropertyHasChanged("brisavex_customerno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the loaded instance of related object Dbmaster as retrieved by Setter or Loader.
    ''' </summary>
    Private _Brisavex_Customer As Global.melredor.Customer.Dbmaster = Nothing

    ''' <summary>
    ''' Object Getter/Loader for Customer.Dbmaster To circumvent additional parameters, _ddx context is used. Not persisted.
    ''' </summary>
    <Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Brisavex_Customer() As Global.melredor.Customer.Dbmaster
        Get
            ' Returns Nothing when no key is set.
            If _brisavex_customerno Is Nothing Then
                Return Nothing
            End If

            ' Loads or throws only when nothing is cached.
            If _Brisavex_Customer Is Nothing Then
                If __AutoLoad Then
                    loadBrisavex_Customer()
                Else
                    Throw New Exception("Attempted to access Brisavex_Customer before calling loadBrisavex_Customer [DBMASTER]")
                End If
            End If
            Return _Brisavex_Customer
        End Get
    End Property

    Public ReadOnly Property brisavex_customerno_NiceID As String
        Get
            If brisavex_customerno Is Nothing Then
                Return Nothing
            End If
            Return brisavex_customerno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Loads related object Dbmaster into _Brisavex_Customer using the _ddx context.
    ''' </summary>
    ''' <param name="reload">If true, forces reloading of relation.</param>
    Public Sub loadBrisavex_Customer(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' Uses the same context rules as the other loaders.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadBrisavex_Customer")
            End If
        End If
        ' A cleared key discards any held Dbmaster.
        If _brisavex_customerno Is Nothing Then
            _Brisavex_Customer = Nothing
        Else
            ' Reloads when asked or when the held customer's key differs from brisavex_customerno.
            If _Brisavex_Customer Is Nothing OrElse reload = True OrElse (_Brisavex_Customer IsNot Nothing AndAlso _Brisavex_Customer.__primarykey <> _brisavex_customerno) Then
                If cached Then
                    _Brisavex_Customer = ddx.LoadCached(Of Global.melredor.Customer.Dbmaster)(_brisavex_customerno)
                Else
                    _Brisavex_Customer = ddx.Load(Of Global.melredor.Customer.Dbmaster)(_brisavex_customerno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only while a Dbmaster object is held.
    ''' </summary>
    Public Function isloadedBrisavex_Customer() As Boolean
        If _Brisavex_Customer Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Keeps brisavex_customerno; only the cached object is dropped.
    ''' </summary>
    Public Sub unloadBrisavex_Customer()
        _Brisavex_Customer = Nothing
    End Sub

    ''' <summary>
    ''' Sets related object Dbmaster to _Brisavex_Customer and sets the value for brisavex_customerno.
    ''' </summary>
    ''' <param name="ob">Dbmaster object to assign, or Nothing to unassign</param>
    Public Sub setBrisavex_Customer(ob As Global.melredor.Customer.Dbmaster)
        ' Starts as changed when nothing is loaded.
        Dim propertychanged As Boolean
        If isloadedBrisavex_Customer() Then
            ' The event fires only when brisavex_customerno changes or on unassigning.
            propertychanged = (Me.Brisavex_Customer IsNot ob)
        Else
            propertychanged = True
        End If

        _Brisavex_Customer = ob
        If ob Is Nothing Then
            _brisavex_customerno = Nothing
        ElseIf _brisavex_customerno IsNot Nothing AndAlso _brisavex_customerno = ob.__primarykey Then
            propertychanged = False
        Else
            ' Stores the key taken from the Dbmaster object, converted to Integer.
            _brisavex_customerno = Convert.ToInt32(ob.__primarykey)
            propertychanged = True
        End If
        If propertychanged Then
            PropertyHasChanged("brisavex_customerno")
        End If
    End Sub

    ''' <summary>
    ''' Independent flag. Setting brisavex_customerno does not touch it.
    ''' </summary>
    Private _is_brisavex_ready As Boolean
    ''' <summary>
    ''' All fields are persisted, and non-nullable
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_brisavex_ready() As Boolean
        Get
            Return _is_brisavex_ready
        End Get
        Set(value As Boolean)
            Dim Changed As Boolean = False
            value = PropertyModify("is_brisavex_ready", value)

            If _is_brisavex_ready <> value Then Changed = True

            If Changed = True Then
                _is_brisavex_ready = value
                PropertyHasChanged("is_brisavex_ready")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links to a St_Bom_Production_Run record; 0 is turned into Nothing.
    ''' </summary>
    Private _prodrunno As Integer?
    ''' <summary>
    ''' Foreign Key to St_Bom_Production_Run Getter/Setter. Is Persisted if value set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property prodrunno() As Integer?
        Get
            Return _prodrunno
        End Get
        Set(value As Integer?)
            If value = 0 Then
                value = Nothing
            End If
            Dim Changed As Boolean = False
            value = PropertyModify("prodrunno", value)

            If value Is Nothing Then
                If _prodrunno IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_prodrunno) Then Changed = True
            End If

            If Changed = True Then
                ' The existence check uses St_Bom_Production_Run under the same guard as the other
                ' keys.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.St_Bom_Production_Run)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("ST_BOM_PRODUCTION_RUN #{0} Does Not Exist In Database [St_Order]", value))
                    End If
                End If
                ' Drops the cached production run, so Prodrun fetches the new one.
                _Prodrun = Nothing
                _prodrunno = value
                PropertyHasChanged("prodrunno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the loaded instance of related object St_Bom_Production_Run as retrieved by Setter or Loader.
    ''' </summary>
    Private _Prodrun As Global.melredor.Stock.St_Bom_Production_Run = Nothing

    ''' <summary>
    ''' Object Getter/Loader for Stock.St_Bom_Production_Run To circumvent additional parameters, _ddx context is used. Not persisted.
    ''' </summary>
    <Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Prodrun() As Global.melredor.Stock.St_Bom_Production_Run
        Get
            ' No key means Nothing, with no loading.
            If _prodrunno Is Nothing Then
                Return Nothing
            End If

            If _Prodrun Is Nothing Then
                If __AutoLoad Then
                    loadProdrun()
                Else
                    Throw New Exception("Attempted to access Prodrun before calling loadProdrun [ST_BOM_PRODUCTION_RUN]")
                End If
            End If
            Return _Prodrun
        End Get
    End Property

    Public ReadOnly Property prodrunno_NiceID As String
        Get
            If prodrunno Is Nothing Then
                Return Nothing
            End If
            Return prodrunno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Loads related object St_Bom_Production_Run into _Prodrun using the _ddx context.
    ''' </summary>
    ''' <param name="reload">If true, forces reloading of relation.</param>
    Public Sub loadProdrun(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' Context rules match the other loaders.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadProdrun")
            End If
        End If
        If _prodrunno Is Nothing Then
            _Prodrun = Nothing
        Else
            ' Refetches on request, on an empty cache, or when the held run's key differs.
            If _Prodrun Is Nothing OrElse reload = True OrElse (_Prodrun IsNot Nothing AndAlso _Prodrun.__primarykey <> _prodrunno) Then
                If cached Then
                    _Prodrun = ddx.LoadCached(Of Global.melredor.Stock.St_Bom_Production_Run)(_prodrunno)
                Else
                    _Prodrun = ddx.Load(Of Global.melredor.Stock.St_Bom_Production_Run)(_prodrunno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when a production run object is held.
    ''' </summary>
    Public Function isloadedProdrun() As Boolean
        If _Prodrun Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Keeps prodrunno as it is.
    ''' </summary>
    Public Sub unloadProdrun()
        _Prodrun = Nothing
    End Sub

    ''' <summary>
    ''' Sets related object St_Bom_Production_Run to _Prodrun and sets the value for prodrunno.
    ''' </summary>
    ''' <param name="ob">St_Bom_Production_Run object to assign, or Nothing to unassign</param>
    Public Sub setProdrun(ob As Global.melredor.Stock.St_Bom_Production_Run)
        ' An unloaded relation counts as changed.
        Dim propertychanged As Boolean
        If isloadedProdrun() Then
            propertychanged = (Me.Prodrun IsNot ob)
        Else
            propertychanged = True
        End If

        _Prodrun = ob
        If ob Is Nothing Then
            _prodrunno = Nothing
        ElseIf _prodrunno IsNot Nothing AndAlso _prodrunno = ob.__primarykey Then
            propertychanged = False
        Else
            ' Sets the key from the object with no existence check.
            _prodrunno = Convert.ToInt32(ob.__primarykey)
            propertychanged = True
        End If
        If propertychanged Then
            PropertyHasChanged("prodrunno")
        End If
    End Sub

    ''' <summary>
    ''' Links to a Jobcard record; 0 is turned into Nothing.
    ''' </summary>
    Private _jobcardno As Integer?
    ''' <summary>
    ''' Foreign Key to Jobcard Getter/Setter. Is Persisted if value set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property jobcardno() As Integer?
        Get
            Return _jobcardno
        End Get
        Set(value As Integer?)
            If value = 0 Then
                value = Nothing
            End If
            Dim Changed As Boolean = False
            value = PropertyModify("jobcardno", value)

            If value Is Nothing Then
                If _jobcardno IsNot Nothing Then Changed = True
            Else
                If Not value.Equals(_jobcardno) Then Changed = True
            End If

            If Changed = True Then
                ' Jobcard existence is checked only when a context is attached and the key is not
                ' Nothing.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Jobcard_.Jobcard)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [St_Order]", value))
                    End If
                End If
                ' Ensures Jobcard reloads for the new jobcardno.
                _Jobcard = Nothing
                _jobcardno = value
                PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the loaded instance of related object Jobcard as retrieved by Setter or Loader.
    ''' </summary>
    Private _Jobcard As Global.melredor.Jobcard_.Jobcard = Nothing

    ''' <summary>
    ''' Object Getter/Loader for Jobcard_.Jobcard To circumvent additional parameters, _ddx context is used. Not persisted.
    ''' </summary>
    <IgnoreDataMember()> _
    <Browsable(True)> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Jobcard() As Global.melredor.Jobcard_.Jobcard
        Get
            ' Returns Nothing for orders with no jobcard.
            If _jobcardno Is Nothing Then
                Return Nothing
            End If

            If _Jobcard Is Nothing Then
                If __AutoLoad Then
                    loadJobcard()
                Else
                    Throw New Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
                End If
            End If
            Return _Jobcard
        End Get
    End Property

    Public ReadOnly Property jobcardno_NiceID As String
        Get
            If jobcardno Is Nothing Then
                Return Nothing
            End If
            Return jobcardno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Loads related object Jobcard into _Jobcard using the _ddx context.
    ''' </summary>
    ''' <param name="reload">If true, forces reloading of relation.</param>
    Public Sub loadJobcard(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' The last relation loader; it follows the same context rules as the others.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadJobcard")
            End If
        End If
        If _jobcardno Is Nothing Then
            _Jobcard = Nothing
        Else
            ' Refetches on request, on an empty cache, or on a key mismatch.
            If _Jobcard Is Nothing OrElse reload = True OrElse (_Jobcard IsNot Nothing AndAlso _Jobcard.__primarykey <> _jobcardno) Then
                If cached Then
                    _Jobcard = ddx.LoadCached(Of Global.melredor.Jobcard_.Jobcard)(_jobcardno)
                Else
                    _Jobcard = ddx.Load(Of Global.melredor.Jobcard_.Jobcard)(_jobcardno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when a Jobcard object is held.
    ''' </summary>
    Public Function isloadedJobcard() As Boolean
        If _Jobcard Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Drops the cached jobcard and keeps jobcardno.
    ''' </summary>
    Public Sub unloadJobcard()
        _Jobcard = Nothing
    End Sub

    ''' <summary>
    ''' Sets related object Jobcard to _Jobcard and sets the value for jobcardno.
    ''' </summary>
    ''' <param name="ob">Jobcard object to assign, or Nothing to unassign</param>
    Public Sub setJobcard(ob As Global.melredor.Jobcard_.Jobcard)
        ' Defaults to changed when nothing is loaded.
        Dim propertychanged As Boolean
        If isloadedJobcard() Then
            propertychanged = (Me.Jobcard IsNot ob)
        Else
            propertychanged = True
        End If

        _Jobcard = ob
        If ob Is Nothing Then
            _jobcardno = Nothing
        ElseIf _jobcardno IsNot Nothing AndAlso _jobcardno = ob.__primarykey Then
            propertychanged = False
        Else
            ' Converts and stores the jobcard key, skipping the setter's checks.
            _jobcardno = Convert.ToInt32(ob.__primarykey)
            propertychanged = True
        End If
        If propertychanged Then
            PropertyHasChanged("jobcardno")
        End If
    End Sub

    ''' <summary>
    ''' Builds the name-to-type map handed to SanitizeDictionary. A new dictionary is created on
    ''' every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' 29 is only a starting capacity; the dictionary grows to hold all 38 entries.
        Dim fields As New Dictionary(Of String, Type)(29)
        fields("orderno") = GetType(Integer)
        ' The edit_userno property is keyed edit_user here and in the dictionary and reader paths.
        ' The name edit_userno is never used as a key.
        fields("edit_user") = GetType(Integer?)
        ' Relation names are listed with the type of their key, Integer?, not with the related
        ' class.
        fields("Edit_User") = GetType(Integer?) 'Foreign link
        fields("empno") = GetType(Integer?)
        fields("Emp") = GetType(Integer?) 'Foreign link
        fields("is_arrived") = GetType(Boolean)
        fields("is_arrived_partial") = GetType(Boolean)
        fields("is_ordered") = GetType(Boolean)
        fields("note") = GetType(String)
        fields("ordered_date") = GetType(DateTime?)
        fields("supplierno") = GetType(Integer?)
        fields("Supplier") = GetType(Integer?) 'Foreign link
        fields("total_exc") = GetType(Decimal)
        fields("total_inc") = GetType(Decimal)
        fields("vat_amount") = GetType(Decimal)
        fields("branchno") = GetType(Integer?)
        fields("Branch") = GetType(Integer?) 'Foreign link
        fields("estimated_time_arrival") = GetType(DateTime?)
        fields("is_supporting_docs_received") = GetType(Boolean)
        fields("is_cancelled") = GetType(Boolean)
        fields("is_approved") = GetType(Boolean)
        fields("projectno") = GetType(Integer?)
        fields("Project") = GetType(Integer?) 'Foreign link
        fields("internalnote") = GetType(String)
        fields("custom_bool1") = GetType(Boolean)
        fields("custom_bool2") = GetType(Boolean)
        fields("custom_bool3") = GetType(Boolean)
        fields("is_rfq") = GetType(Boolean)
        fields("warehouseno") = GetType(Integer?)
        fields("Warehouse") = GetType(Integer?) 'Foreign link
        fields("created_date") = GetType(DateTime?)
        fields("brisavex_customerno") = GetType(Integer?)
        fields("Brisavex_Customer") = GetType(Integer?) 'Foreign link
        fields("is_brisavex_ready") = GetType(Boolean)
        fields("prodrunno") = GetType(Integer?)
        fields("Prodrun") = GetType(Integer?) 'Foreign link
        fields("jobcardno") = GetType(Integer?)
        fields("Jobcard") = GetType(Integer?) 'Foreign link
        Return fields
    End Function

    ''' <summary>
    ''' Supplies this class's type map to the base SanitizeDictionary, which decides what is kept or
    ''' converted.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly, with no PropertyModify, truncation, clamping, 0-to-Nothing
    ''' rule, existence check or change events. Keys absent from dict leave their field as it was,
    ''' so a partial dictionary updates only the columns it lists.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' When sanitize is True, dict is replaced by the sanitised copy before any field is read.
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        ' val is reused for every lookup. Each assignment sits inside its own If, so a missing key
        ' cannot copy the previous value into a field.
        Dim val As Object = Nothing
        If dict.TryGetValue("orderno", val) Then
            ' DBNull marks a database null. Non-nullable fields fall back to 0 or False, and
            ' nullable ones to Nothing.
            If val Is DBNull.Value Then
                Me._orderno = 0
            Else
                ' An Object-to-Integer assignment converts at run time and throws if val cannot
                ' become an Integer.
                Me._orderno = val
            End If
        End If

        ' Reads the column name edit_user into the edit_userno field.
        If dict.TryGetValue("edit_user", val) Then
            If val Is DBNull.Value Then
                Me._edit_userno = Nothing
            Else
                ' A stored 0 is kept as 0 on this path, unlike the setter. A previously loaded
                ' Edit_User is not cleared here, so call loadEdit_User or unloadEdit_User to bring
                ' it in line with the new key.
                Me._edit_userno = val
            End If
        End If

        If dict.TryGetValue("empno", val) Then
            If val Is DBNull.Value Then
                Me._empno = Nothing
            Else
                Me._empno = val
            End If
        End If

        If dict.TryGetValue("is_arrived", val) Then
            If val Is DBNull.Value Then
                Me._is_arrived = False
            Else
                Me._is_arrived = val
            End If
        End If

        If dict.TryGetValue("is_arrived_partial", val) Then
            If val Is DBNull.Value Then
                Me._is_arrived_partial = False
            Else
                Me._is_arrived_partial = val
            End If
        End If

        If dict.TryGetValue("is_ordered", val) Then
            If val Is DBNull.Value Then
                Me._is_ordered = False
            Else
                Me._is_ordered = val
            End If
        End If

        If dict.TryGetValue("note", val) Then
            If val Is DBNull.Value Then
                Me._note = Nothing
            Else
                ' No 200-character cut on this path.
                Me._note = val
            End If
        End If

        If dict.TryGetValue("ordered_date", val) Then
            If val Is DBNull.Value Then
                Me._ordered_date = Nothing
            Else
                Me._ordered_date = val
            End If
        End If

        If dict.TryGetValue("supplierno", val) Then
            If val Is DBNull.Value Then
                Me._supplierno = Nothing
            Else
                ' _Supplier is left as it was; loadSupplier replaces it on a key mismatch.
                Me._supplierno = val
            End If
        End If

        If dict.TryGetValue("total_exc", val) Then
            If val Is DBNull.Value Then
                Me._total_exc = 0
            Else
                ' Totals arrive unclamped here, unlike the setter and _FromSQLReader.
                Me._total_exc = val
            End If
        End If

        If dict.TryGetValue("total_inc", val) Then
            If val Is DBNull.Value Then
                Me._total_inc = 0
            Else
                Me._total_inc = val
            End If
        End If

        If dict.TryGetValue("vat_amount", val) Then
            If val Is DBNull.Value Then
                Me._vat_amount = 0
            Else
                Me._vat_amount = val
            End If
        End If

        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                Me._branchno = Nothing
            Else
                Me._branchno = val
            End If
        End If

        If dict.TryGetValue("estimated_time_arrival", val) Then
            If val Is DBNull.Value Then
                Me._estimated_time_arrival = Nothing
            Else
                Me._estimated_time_arrival = val
            End If
        End If

        If dict.TryGetValue("is_supporting_docs_received", val) Then
            If val Is DBNull.Value Then
                Me._is_supporting_docs_received = False
            Else
                Me._is_supporting_docs_received = val
            End If
        End If

        If dict.TryGetValue("is_cancelled", val) Then
            If val Is DBNull.Value Then
                Me._is_cancelled = False
            Else
                Me._is_cancelled = val
            End If
        End If

        If dict.TryGetValue("is_approved", val) Then
            If val Is DBNull.Value Then
                Me._is_approved = False
            Else
                Me._is_approved = val
            End If
        End If

        If dict.TryGetValue("projectno", val) Then
            If val Is DBNull.Value Then
                Me._projectno = Nothing
            Else
                Me._projectno = val
            End If
        End If

        If dict.TryGetValue("internalnote", val) Then
            If val Is DBNull.Value Then
                Me._internalnote = Nothing
            Else
                ' No 4000-character cut on this path.
                Me._internalnote = val
            End If
        End If

        If dict.TryGetValue("custom_bool1", val) Then
            If val Is DBNull.Value Then
                Me._custom_bool1 = False
            Else
                Me._custom_bool1 = val
            End If
        End If

        If dict.TryGetValue("custom_bool2", val) Then
            If val Is DBNull.Value Then
                Me._custom_bool2 = False
            Else
                Me._custom_bool2 = val
            End If
        End If

        If dict.TryGetValue("custom_bool3", val) Then
            If val Is DBNull.Value Then
                Me._custom_bool3 = False
            Else
                Me._custom_bool3 = val
            End If
        End If

        If dict.TryGetValue("is_rfq", val) Then
            If val Is DBNull.Value Then
                Me._is_rfq = False
            Else
                Me._is_rfq = val
            End If
        End If

        If dict.TryGetValue("warehouseno", val) Then
            If val Is DBNull.Value Then
                Me._warehouseno = Nothing
            Else
                Me._warehouseno = val
            End If
        End If

        If dict.TryGetValue("created_date", val) Then
            If val Is DBNull.Value Then
                Me._created_date = Nothing
            Else
                Me._created_date = val
            End If
        End If

        If dict.TryGetValue("brisavex_customerno", val) Then
            If val Is DBNull.Value Then
                Me._brisavex_customerno = Nothing
            Else
                Me._brisavex_customerno = val
            End If
        End If

        If dict.TryGetValue("is_brisavex_ready", val) Then
            If val Is DBNull.Value Then
                Me._is_brisavex_ready = False
            Else
                Me._is_brisavex_ready = val
            End If
        End If

        If dict.TryGetValue("prodrunno", val) Then
            If val Is DBNull.Value Then
                Me._prodrunno = Nothing
            Else
                Me._prodrunno = val
            End If
        End If

        If dict.TryGetValue("jobcardno", val) Then
            If val Is DBNull.Value Then
                Me._jobcardno = Nothing
            Else
                ' The last field read. The cached related objects are not touched anywhere in this
                ' method.
                Me._jobcardno = val
            End If
        End If

    End Sub

    ''' <summary>
    ''' Produces the same keys _FromDictionary reads, including edit_user for edit_userno, so the
    ''' pair round-trips. Nullable fields go out as Nothing, not DBNull, and no related objects are
    ''' included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity matches the 29 entries added below.
        Dim dict As New Dictionary(Of String, Object)(29)
        ' Add throws on a duplicate key; each key here appears once.
        dict.Add("orderno", Me._orderno)
        dict.Add("edit_user", Me._edit_userno)
        dict.Add("empno", Me._empno)
        dict.Add("is_arrived", Me._is_arrived)
        dict.Add("is_arrived_partial", Me._is_arrived_partial)
        dict.Add("is_ordered", Me._is_ordered)
        dict.Add("note", Me._note)
        dict.Add("ordered_date", Me._ordered_date)
        dict.Add("supplierno", Me._supplierno)
        dict.Add("total_exc", Me._total_exc)
        dict.Add("total_inc", Me._total_inc)
        dict.Add("vat_amount", Me._vat_amount)
        dict.Add("branchno", Me._branchno)
        dict.Add("estimated_time_arrival", Me._estimated_time_arrival)
        dict.Add("is_supporting_docs_received", Me._is_supporting_docs_received)
        dict.Add("is_cancelled", Me._is_cancelled)
        dict.Add("is_approved", Me._is_approved)
        dict.Add("projectno", Me._projectno)
        dict.Add("internalnote", Me._internalnote)
        dict.Add("custom_bool1", Me._custom_bool1)
        dict.Add("custom_bool2", Me._custom_bool2)
        dict.Add("custom_bool3", Me._custom_bool3)
        dict.Add("is_rfq", Me._is_rfq)
        dict.Add("warehouseno", Me._warehouseno)
        dict.Add("created_date", Me._created_date)
        dict.Add("brisavex_customerno", Me._brisavex_customerno)
        dict.Add("is_brisavex_ready", Me._is_brisavex_ready)
        dict.Add("prodrunno", Me._prodrunno)
        dict.Add("jobcardno", Me._jobcardno)
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. Columns it lacks are skipped and their fields
    ''' keep their current values, as in _FromDictionary.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' idx is reused for every column. Each read happens only inside a successful TryGetValue.
        Dim idx As Integer = 0
        If colidx.TryGetValue("orderno", idx) Then
            ' A database null becomes 0 for the key, so a null orderno reads as "0" in
            ' orderno_NiceID.
            If reader.IsDBNull(idx) Then
                Me._orderno = 0
            Else
                ' Typed getters such as GetInt32 expect the column's type to match; there is no
                ' conversion step here.
                Me._orderno = reader.GetInt32(idx)
            End If
        End If
        ' The edit_user column fills the edit_userno field, matching the dictionary keys.
        If colidx.TryGetValue("edit_user", idx) Then
            If reader.IsDBNull(idx) Then
                Me._edit_userno = Nothing
            Else
                ' A 0 in the column is stored as 0. Only the setter maps 0 to Nothing.
                Me._edit_userno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("empno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._empno = Nothing
            Else
                Me._empno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("is_arrived", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_arrived = False
            Else
                Me._is_arrived = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_arrived_partial", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_arrived_partial = False
            Else
                Me._is_arrived_partial = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_ordered", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_ordered = False
            Else
                Me._is_ordered = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                Me._note = Nothing
            Else
                ' Strings are taken whole; the 200-character limit of the setter is not applied.
                Me._note = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("ordered_date", idx) Then
            If reader.IsDBNull(idx) Then
                Me._ordered_date = Nothing
            Else
                Me._ordered_date = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("supplierno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._supplierno = Nothing
            Else
                Me._supplierno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("total_exc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._total_exc = 0
            Else
                ' Only the upper bound applies on this path. A value above
                ' MaxValuePrecisionScale(12, 2) is lowered to it by Math.Min, while a value below
                ' the lower bound passes through.
                Me._total_exc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("total_inc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._total_inc = 0
            Else
                ' Same upper-only cap as total_exc.
                Me._total_inc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("vat_amount", idx) Then
            If reader.IsDBNull(idx) Then
                Me._vat_amount = 0
            Else
                ' Same upper-only cap as the other totals.
                Me._vat_amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._branchno = Nothing
            Else
                Me._branchno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("estimated_time_arrival", idx) Then
            If reader.IsDBNull(idx) Then
                Me._estimated_time_arrival = Nothing
            Else
                ' Read with GetDateTime, so the column must hold a date type.
                Me._estimated_time_arrival = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("is_supporting_docs_received", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_supporting_docs_received = False
            Else
                Me._is_supporting_docs_received = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_cancelled", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_cancelled = False
            Else
                Me._is_cancelled = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_approved", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_approved = False
            Else
                Me._is_approved = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("projectno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._projectno = Nothing
            Else
                Me._projectno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("internalnote", idx) Then
            If reader.IsDBNull(idx) Then
                Me._internalnote = Nothing
            Else
                ' Stored at full length; the 4000-character limit of the setter is not applied.
                Me._internalnote = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool1", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_bool1 = False
            Else
                Me._custom_bool1 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool2", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_bool2 = False
            Else
                Me._custom_bool2 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool3", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_bool3 = False
            Else
                Me._custom_bool3 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_rfq", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_rfq = False
            Else
                Me._is_rfq = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("warehouseno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._warehouseno = Nothing
            Else
                Me._warehouseno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("created_date", idx) Then
            If reader.IsDBNull(idx) Then
                Me._created_date = Nothing
            Else
                Me._created_date = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("brisavex_customerno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._brisavex_customerno = Nothing
            Else
                Me._brisavex_customerno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("is_brisavex_ready", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_brisavex_ready = False
            Else
                Me._is_brisavex_ready = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("prodrunno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._prodrunno = Nothing
            Else
                Me._prodrunno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("jobcardno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jobcardno = Nothing
            Else
                ' The last column read. Cached related objects keep whatever they held before the
                ' read.
                Me._jobcardno = reader.GetInt32(idx)
            End If
        End If
    End Sub


End Class
End Namespace
