' Maps one row of the EMP_NORMAL_COMPANYCONTRIBUTION table onto a change-tracked entity with an
' integer key, four nullable foreign keys, a description and a decimal amount. Each public setter
' passes its value through PropertyModify, compares the result with the stored field, and only
' then writes the field and calls PropertyHasChanged. The four key setters also check that the
' referenced row exists when a context is attached and no load is in progress. Each foreign key
' has a lazily loaded object with load, unload, isloaded and set methods that keep the number and
' the object in step. _FromSQLReader and _FromDictionary fill the private fields directly and skip
' the setters, and _ToDictionary reads the same fields back out, so all three must list the same
' columns.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports melredor.GL
Imports System.Security
Imports melredor.Employee
Imports Newtonsoft.Json

Namespace DD.Employee
''' <summary>
''' Marked for both binary and data-contract serialization. Only members carrying DataMember take
''' part in the contract, so the cached related objects and the metadata overrides stay out of it.
''' </summary>
<Serializable, DataContract()> _
Public Class Emp_Normal_Companycontribution
    Inherits DDbase

    ''' <summary>
    ''' Excluded from the data contract so the table name is never serialized as a field.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "EMP_NORMAL_COMPANYCONTRIBUTION"
        End Get
    End Property

    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return pkno
        End Get
        Set(value As Object)
            ' Assigns through the pkno property rather than the field, so PropertyModify and
            ' change notification still run. The Object is converted to Integer on assignment.
            pkno = value
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' Must match the "pkno" key used in _FromSQLReader, _FromDictionary and _ToDictionary.
            Return "pkno"
        End Get
    End Property

#Region " Property pkno (Int) ************************************************************ "

    Public ReadOnly Property pkno_NiceID() As String
        Get
            ' Gives the plain decimal text of the key. For example, 42 gives "42", and an unsaved
            ' row with key 0 gives "0".
            Return pkno.ToString
        End Get
    End Property

    Private _pkno As Integer
    <DataMember()> _
    Public Overridable Property pkno() As Integer
        Get
            Return _pkno
        End Get
        Set(ByVal value As Integer)
            ' Unlike the foreign-key setters, this setter keeps zero as a real value and does not
            ' turn it into Nothing.
            Dim changed As Boolean = False

            ' PropertyModify may replace the incoming value, so the change test below compares its
            ' result and not the caller's value.
            value = PropertyModify("pkno", value)

            If _pkno <> value Then changed = True

            ' When the value is unchanged, the field write and notification are skipped, so
            ' assigning the current key raises no change.
            If changed Then
                _pkno = value
                PropertyHasChanged("pkno")
            End If

      End Set
    End Property

#End Region



#Region " Property employeeno (Int?) ************************************************* "

    Private _employeeno As Integer?
    <DataMember()> _
    Public Overridable Property employeeno() As Integer?
        Get
            Return _employeeno
        End Get
        Set(ByVal value As Integer?)
            ' Zero is treated as no reference, so setting 0 stores Nothing. When the value is
            ' already Nothing, the comparison yields Nothing, which If treats as False, so Nothing
            ' passes through unchanged.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False

            ' The zero rule runs before PropertyModify, so a 0 returned by PropertyModify itself
            ' is kept as 0.
            value = PropertyModify("employeeno", value)

            '[CHANGED CHECK]============
            If value Is Nothing Then
                ' This test is aware of Nothing. Nothing to Nothing is no change, Nothing to 5 or
                ' 5 to Nothing is a change, and 5 to 5 is not.
                If Not _employeeno Is Nothing Then changed = True
            Else
                If Not value.Equals(_employeeno) Then changed = True
            End If
            '[/CHANGED CHECK]============

            If changed Then

                '[FOREIGN CHECK]================================
                If Not _ddx Is Nothing Then
                    ' Existence is checked only when a context is attached, the key is not null,
                    ' no load is in progress and __checkForeignExists is on. Clearing the key
                    ' never queries the context.
                    If Not value Is Nothing Then
                        If Not _ddx._loading And Me.__checkForeignExists Then
                            If Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                                ' Thrown before any field is written, so a failed check leaves the
                                ' old key and the cached Employee in place.
                                Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Normal_Companycontribution]", value))
                            End If
                        End If
                    End If
                End If
                '[/FOREIGN CHECK]================================

                _Employee = Nothing

                ' The cached Employee was dropped just above, so the next read of Employee fetches
                ' the row for the new key instead of returning the old object.
                _employeeno = value
                PropertyHasChanged("employeeno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Navigation property. It is kept out of JSON and the data contract so only employeeno is
    ''' serialized, while Browsable(True) keeps it visible to designers and grids.
    ''' </summary>
    <JsonIgnore(), IgnoreDataMember(), Browsable(True)> _
    Public Overridable ReadOnly Property Employee() As melredor.Employee.Employees
        Get
            ' No key means no related row, so Nothing is returned without touching the context or
            ' the auto-load flag.
            If Not _employeeno.HasValue Then Return Nothing
            If _Employee Is Nothing Then
                ' With __AutoLoad on, the first read loads the row. If no context is attached,
                ' loadEmployee returns quietly and this getter then returns Nothing.
                If Me.__AutoLoad Then
                    loadEmployee()
                Else
                    ' Without auto-load, the caller must call loadEmployee first. A read before
                    ' that fails here instead of returning Nothing.
                    Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                End If
            End If
            Return _Employee
        End Get
    End Property
    ''' <summary>
    ''' Cache for the related Employees object. The employeeno setter and unloadEmployee clear it,
    ''' and loadEmployee and setEmployee fill it.
    ''' </summary>
    Private _Employee As melredor.Employee.Employees = Nothing

    Public ReadOnly Property employeeno_NiceID() As String
        Get
            If Not employeeno.HasValue Then Return Nothing
            ' Boxing the Nullable boxes its underlying Integer, so ToString gives its digits. For
            ' example, 17 gives "17".
            Dim idval As Object = employeeno
            Return idval.ToString
        End Get
    End Property

    Public Function isloadedEmployee() As Boolean
        ' Reports only whether an object is cached. It does not check that the object's key
        ' matches employeeno.
        If _Employee Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Drops the cached object but keeps employeeno, so the next Employee read either reloads or
    ''' throws, depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadEmployee()
        _Employee = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when the cached object matches. cached selects
    ''' ddx.LoadCached instead of ddx.Load.
    ''' </summary>
    Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' With auto-load on, a missing context is tolerated and nothing is loaded. Without
            ' auto-load, a missing context is an error.
            If Me.__AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadEmployee")
        End If

        If Not _employeeno.HasValue Then
            ' A null key clears any cached object so that Employee and employeeno cannot disagree.
            _Employee = Nothing
        Else

            If Not _Employee Is Nothing Then
                If reload = False Then
                    If Not _Employee Is Nothing Then
                        ' The cached object is kept only if its key still equals employeeno. For
                        ' example, cached key 5 with employeeno 7 falls through and loads row 7,
                        ' which also covers keys written directly by _FromSQLReader or
                        ' _FromDictionary.
                        If _Employee.__primarykey = _employeeno Then
                            Exit Sub
                        End If
                    End If
                End If
            End If

            If cached Then
                _Employee = ddx.LoadCached(Of melredor.Employee.Employees)(_employeeno)
            Else
                _Employee = ddx.Load(Of melredor.Employee.Employees)(_employeeno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the relation from an object instead of a number. It writes _Employee and _employeeno
    ''' directly, so PropertyModify, the zero rule and the existence check are all bypassed.
    ''' </summary>
    Public Sub setEmployee(ByVal ob As melredor.Employee.Employees)
        Dim changed As Boolean
        If Me.isloadedEmployee Then
            ' When an object is already cached, passing that same instance starts as no change.
            ' Any other instance, or an empty cache, starts as a change.
            If Not Me.Employee Is ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Employee = ob
        If ob Is Nothing Then
            ' Passing Nothing clears the key while the change flag keeps its starting value. So
            ' with nothing cached, a notification is raised even if the key was already empty.
            _employeeno = Nothing
        Else
            If _employeeno.HasValue Then
                ' Equal keys override the earlier flag. For example, employeeno 5 and a different
                ' instance whose key is 5 raise no change.
                If _employeeno = ob.__primarykey Then
                    changed = False
                Else
                    ' __primarykey is typed Object, so the key is converted with Convert.ToInt32
                    ' before it is stored.
                    _employeeno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            Else
                _employeeno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        ' The notification uses the column name employeeno and not Employee, so listeners see a
        ' key change.
        If changed Then PropertyHasChanged("employeeno")
    End Sub

#End Region


#Region " Property taxcodeno (Int?) ************************************************* "

    Private _taxcodeno As Integer?
    <DataMember()> _
    Public Overridable Property taxcodeno() As Integer?
        Get
            Return _taxcodeno
        End Get
        Set(ByVal value As Integer?)
            ' Same zero rule as employeeno: both 0 and Nothing mean no tax code is referenced.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False

            ' Runs after the zero rule and before the change test, exactly as in the other key
            ' setters.
            value = PropertyModify("taxcodeno", value)

            '[CHANGED CHECK]============
            If value Is Nothing Then
                If Not _taxcodeno Is Nothing Then changed = True
            Else
                If Not value.Equals(_taxcodeno) Then changed = True
            End If
            '[/CHANGED CHECK]============

            If changed Then

                '[FOREIGN CHECK]================================
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing Then
                        If Not _ddx._loading And Me.__checkForeignExists Then
                            ' The existence check targets Emp_Taxincomecodes, and the message
                            ' names that table and this entity.
                            If Not _ddx.Exists(Of melredor.Employee.Emp_Taxincomecodes)(value) Then
                                Throw New DatabaseNotFoundException(String.Format("EMP_TAXINCOMECODES #{0} Does Not Exist In Database [Emp_Normal_Companycontribution]", value))
                            End If
                        End If
                    End If
                End If
                '[/FOREIGN CHECK]================================

                _Taxcode = Nothing

                ' _Taxcode was cleared just above, so a stale tax code object is never returned
                ' for the new key.
                _taxcodeno = value
                PropertyHasChanged("taxcodeno")
            End If

        End Set
    End Property

    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Taxcode() As melredor.Employee.Emp_Taxincomecodes
        Get
            If Not _taxcodeno.HasValue Then Return Nothing
            If _Taxcode Is Nothing Then
                If Me.__AutoLoad Then
                    ' Auto-load only fills _Taxcode. The other three relations load independently
                    ' and only when they are read.
                    loadTaxcode()
                Else
                    Throw New Exception("Attempted to access Taxcode before calling loadTaxcode [EMP_TAXINCOMECODES]")
                End If
            End If
            Return _Taxcode
        End Get
    End Property
    ''' <summary>
    ''' Cache for the related Emp_Taxincomecodes object, separate from the other three caches.
    ''' </summary>
    Private _Taxcode As melredor.Employee.Emp_Taxincomecodes = Nothing

    Public ReadOnly Property taxcodeno_NiceID() As String
        Get
            If Not taxcodeno.HasValue Then Return Nothing
            Dim idval As Object = taxcodeno
            Return idval.ToString
        End Get
    End Property

    Public Function isloadedTaxcode() As Boolean
        If _Taxcode Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadTaxcode()
        _Taxcode = Nothing
    End Sub
    Public Sub loadTaxcode(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadTaxcode")
        End If

        If Not _taxcodeno.HasValue Then
            _Taxcode = Nothing
        Else

            If Not _Taxcode Is Nothing Then
                If reload = False Then
                    If Not _Taxcode Is Nothing Then
                        ' Compares the cached object's key with taxcodeno and returns early only
                        ' when they match and reload is False.
                        If _Taxcode.__primarykey = _taxcodeno Then
                            Exit Sub
                        End If
                    End If
                End If
            End If

            If cached Then
                ' The fetched object replaces the cache even when the same key was loaded before,
                ' because reload is True or the keys differ.
                _Taxcode = ddx.LoadCached(Of melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
            Else
                _Taxcode = ddx.Load(Of melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
            End If
        End If
    End Sub
    Public Sub setTaxcode(ByVal ob As melredor.Employee.Emp_Taxincomecodes)
        Dim changed As Boolean
        If Me.isloadedTaxcode Then
            ' Reads through Taxcode, which cannot trigger a load here because isloadedTaxcode has
            ' just confirmed an object is cached.
            If Not Me.Taxcode Is ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Taxcode = ob
        If ob Is Nothing Then
            _taxcodeno = Nothing
        Else
            If _taxcodeno.HasValue Then
                If _taxcodeno = ob.__primarykey Then
                    changed = False
                Else
                    _taxcodeno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            Else
                _taxcodeno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        ' Raises the notification for taxcodeno only. Taxcode itself raises none.
        If changed Then PropertyHasChanged("taxcodeno")
    End Sub

#End Region


#Region " Property glaccno (Int?) ************************************************* "

    Private _glaccno As Integer?
    <DataMember()> _
    Public Overridable Property glaccno() As Integer?
        Get
            Return _glaccno
        End Get
        Set(ByVal value As Integer?)
            ' Same zero rule: 0 and Nothing both mean no general-ledger account.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False

            value = PropertyModify("glaccno", value)

            '[CHANGED CHECK]============
            If value Is Nothing Then
                If Not _glaccno Is Nothing Then changed = True
            Else
                If Not value.Equals(_glaccno) Then changed = True
            End If
            '[/CHANGED CHECK]============

            If changed Then

                '[FOREIGN CHECK]================================
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing Then
                        If Not _ddx._loading And Me.__checkForeignExists Then
                            ' Both glaccno and payment_glaccno point at Glaccount, each with its
                            ' own cache, so loading one never fills the other.
                            If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
                                Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Normal_Companycontribution]", value))
                            End If
                        End If
                    End If
                End If
                '[/FOREIGN CHECK]================================

                _Glacc = Nothing

                ' Stored only after the existence check has passed or been skipped.
                _glaccno = value
                PropertyHasChanged("glaccno")
            End If

        End Set
    End Property

    <JsonIgnore(), Browsable(True), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Glacc() As melredor.GL.Glaccount
        Get
            If Not _glaccno.HasValue Then Return Nothing
            If _Glacc Is Nothing Then
                If Me.__AutoLoad Then
                    ' loadGlacc is called with its defaults, so the getter never forces a reload
                    ' and never uses the cached loader.
                    loadGlacc()
                Else
                    Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
                End If
            End If
            Return _Glacc
        End Get
    End Property
    ''' <summary>
    ''' Cache for the Glaccount referenced by glaccno, independent of _Payment_Glacc even when both
    ''' keys hold the same number.
    ''' </summary>
    Private _Glacc As melredor.GL.Glaccount = Nothing

    Public ReadOnly Property glaccno_NiceID() As String
        Get
            If Not glaccno.HasValue Then Return Nothing
            Dim idval As Object = glaccno
            Return idval.ToString
        End Get
    End Property

    Public Function isloadedGlacc() As Boolean
        If _Glacc Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadGlacc()
        _Glacc = Nothing
    End Sub
    Public Sub loadGlacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadGlacc")
        End If

        If Not _glaccno.HasValue Then
            _Glacc = Nothing
        Else

            If Not _Glacc Is Nothing Then
                If reload = False Then
                    If Not _Glacc Is Nothing Then
                        ' A matching key keeps the current object, so repeated calls without
                        ' reload do not query the context again.
                        If _Glacc.__primarykey = _glaccno Then
                            Exit Sub
                        End If
                    End If
                End If
            End If

            If cached Then
                ' The cached flag decides between LoadCached and Load, and both are keyed by
                ' glaccno.
                _Glacc = ddx.LoadCached(Of melredor.GL.Glaccount)(_glaccno)
            Else
                _Glacc = ddx.Load(Of melredor.GL.Glaccount)(_glaccno)
            End If
        End If
    End Sub
    Public Sub setGlacc(ByVal ob As melredor.GL.Glaccount)
        Dim changed As Boolean
        If Me.isloadedGlacc Then
            If Not Me.Glacc Is ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Glacc = ob
        If ob Is Nothing Then
            _glaccno = Nothing
        Else
            If _glaccno.HasValue Then
                ' Equal keys reset changed to False even when a different Glaccount instance was
                ' passed.
                If _glaccno = ob.__primarykey Then
                    changed = False
                Else
                    _glaccno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            Else
                _glaccno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        ' Notifies under glaccno. A caller watching Glacc sees no separate event.
        If changed Then PropertyHasChanged("glaccno")
    End Sub

#End Region


#Region " Property payment_glaccno (Int?) ************************************************* "

    Private _payment_glaccno As Integer?
    <DataMember()> _
    Public Overridable Property payment_glaccno() As Integer?
        Get
            Return _payment_glaccno
        End Get
        Set(ByVal value As Integer?)
            ' Same zero rule: 0 and Nothing both mean no payment account.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False

            value = PropertyModify("payment_glaccno", value)

            '[CHANGED CHECK]============
            If value Is Nothing Then
                If Not _payment_glaccno Is Nothing Then changed = True
            Else
                If Not value.Equals(_payment_glaccno) Then changed = True
            End If
            '[/CHANGED CHECK]============

            If changed Then

                '[FOREIGN CHECK]================================
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing Then
                        If Not _ddx._loading And Me.__checkForeignExists Then
                            ' Uses the same Glaccount existence check as glaccno, so the error
                            ' text does not say which of the two columns failed.
                            If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
                                Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Normal_Companycontribution]", value))
                            End If
                        End If
                    End If
                End If
                '[/FOREIGN CHECK]================================

                _Payment_Glacc = Nothing

                ' _Payment_Glacc was cleared before this write, so Payment_Glacc reloads for the
                ' new key on its next read.
                _payment_glaccno = value
                PropertyHasChanged("payment_glaccno")
            End If

        End Set
    End Property

    <IgnoreDataMember(), Browsable(True), JsonIgnore()> _
    Public Overridable ReadOnly Property Payment_Glacc() As melredor.GL.Glaccount
        Get
            If Not _payment_glaccno.HasValue Then Return Nothing
            If _Payment_Glacc Is Nothing Then
                If Me.__AutoLoad Then
                    ' Auto-load affects only this relation's cache. Loading glaccno's account does
                    ' not satisfy it.
                    loadPayment_Glacc()
                Else
                    Throw New Exception("Attempted to access Payment_Glacc before calling loadPayment_Glacc [GLACCOUNT]")
                End If
            End If
            Return _Payment_Glacc
        End Get
    End Property
    Private _Payment_Glacc As melredor.GL.Glaccount = Nothing

    Public ReadOnly Property payment_glaccno_NiceID() As String
        Get
            If Not payment_glaccno.HasValue Then Return Nothing
            Dim idval As Object = payment_glaccno
            Return idval.ToString
        End Get
    End Property

    Public Function isloadedPayment_Glacc() As Boolean
        If _Payment_Glacc Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadPayment_Glacc()
        _Payment_Glacc = Nothing
    End Sub
    Public Sub loadPayment_Glacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadPayment_Glacc")
        End If

        If Not _payment_glaccno.HasValue Then
            _Payment_Glacc = Nothing
        Else

            If Not _Payment_Glacc Is Nothing Then
                If reload = False Then
                    If Not _Payment_Glacc Is Nothing Then
                        ' Only a matching cached key prevents a new fetch. A mismatch, such as a
                        ' key changed by _FromSQLReader, reloads.
                        If _Payment_Glacc.__primarykey = _payment_glaccno Then
                            Exit Sub
                        End If
                    End If
                End If
            End If

            If cached Then
                _Payment_Glacc = ddx.LoadCached(Of melredor.GL.Glaccount)(_payment_glaccno)
            Else
                _Payment_Glacc = ddx.Load(Of melredor.GL.Glaccount)(_payment_glaccno)
            End If
        End If
    End Sub
    Public Sub setPayment_Glacc(ByVal ob As melredor.GL.Glaccount)
        Dim changed As Boolean
        If Me.isloadedPayment_Glacc Then
            ' Identity comparison with Is: only the very same instance counts as unchanged at this
            ' stage.
            If Not Me.Payment_Glacc Is ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Payment_Glacc = ob
        If ob Is Nothing Then
            _payment_glaccno = Nothing
        Else
            If _payment_glaccno.HasValue Then
                If _payment_glaccno = ob.__primarykey Then
                    changed = False
                Else
                    _payment_glaccno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            Else
                ' An empty key is always filled from the object and marked as a change.
                _payment_glaccno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        ' A single notification is raised at the end, after both the cache and the key have been
        ' updated.
        If changed Then PropertyHasChanged("payment_glaccno")
    End Sub

#End Region


#Region " Property description (String) ************************************************ "

    Private _description As String
    <DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False

            ' Nothing skips the length rule and is stored as Nothing, not as an empty string.
            If Not value Is Nothing Then
                If value.Length > 255 Then
                    ' For example, a 300-character string keeps its first 255 characters. changed
                    ' is forced True, so PropertyHasChanged fires even if those 255 characters
                    ' equal the stored value.
                    value = value.Substring(0, 255)
                    changed = True ' Rule Application IS a Change
                End If
            End If

            ' Truncation comes first, so PropertyModify sees at most 255 characters, but its
            ' result is not truncated again.
            value = PropertyModify("description", value)

            '[CHANGED CHECK]============
            If value Is Nothing Then
                If _description IsNot Nothing Then changed = True
            Else
                ' String.Equals is ordinal and case-sensitive, so a change only in letter case
                ' still counts as a change.
                If Not value.Equals(_description) Then changed = True
            End If
            '[/CHANGED CHECK]============

            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If

        End Set
    End Property

#End Region


#Region " Property amount (Decimal) *************************************************** "

    Private _amount As Decimal
    <DataMember()> _
    Public Overridable Property amount() As Decimal
        Get
            Return _amount
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False

            ' Values above the bound from MaxValuePrecisionScale(12, 2) are clamped only when no
            ' context is attached or it is not loading, so values set during a load keep their
            ' original value.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' The lower bound follows the same rule, using MinValuePrecisionScale(12, 2).
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            ' Clamping comes before PropertyModify, so a value it returns is stored without being
            ' clamped.
            value = PropertyModify("amount", value)

            ' Decimal compares by value, so 1.0 and 1.00 count as equal and raise no change.
            If _amount <> value Then changed = True

            If changed Then
                _amount = value
                PropertyHasChanged("amount")
            End If

        End Set
    End Property

#End Region

#Region "Friend _Fields"
    ''' <summary>
    ''' Name-to-type map of accepted fields, passed to SanitizeDictionary. Navigation names such as
    ''' Employee map to the nullable Integer key type. Eleven entries are stored; the capacity of 7
    ''' is only an initial size.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(7)
        d("pkno") = GetType(Int32)
        d("employeeno") = GetType(System.Nullable(Of Int32))
        d("Employee") = GetType(System.Nullable(Of Int32))
        d("taxcodeno") = GetType(System.Nullable(Of Int32))
        d("Taxcode") = GetType(System.Nullable(Of Int32))
        d("glaccno") = GetType(System.Nullable(Of Int32))
        d("Glacc") = GetType(System.Nullable(Of Int32))
        d("payment_glaccno") = GetType(System.Nullable(Of Int32))
        d("Payment_Glacc") = GetType(System.Nullable(Of Int32))
        d("description") = GetType(String)
        d("amount") = GetType(Decimal)
        Return d
    End Function
    ''' <summary>
    ''' Supplies this class's own field map to SanitizeDictionary. _FromDictionary calls it only
    ''' when sanitize is True.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

#End Region
#Region "Friend Sub _FromDictionary(dict As Dictionary(Of String, Object))"
    ''' <summary>
    ''' Writes private fields directly, so no setter rules run: no PropertyModify, no
    ''' zero-to-Nothing rule, no truncation, no clamping, no existence check and no
    ''' PropertyHasChanged.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        'CHANGE MAY 2015 TO HANDLE FIELDS THAT ARE NOT IN DICTIONARY
        If sanitize = True Then dict = _SanitizeDictionary(dict)
        ' One holder is reused for every lookup. A key absent from dict leaves its field as it
        ' was, so a partial dictionary updates only the fields it names.
        Dim v As Object = Nothing
        If dict.TryGetValue("pkno", v) Then
            ' DBNull maps to 0 for the non-nullable pkno and amount, and to Nothing for the
            ' nullable and string fields.
            If v Is DBNull.Value Then
                Me._pkno = 0
            Else
                ' A plain Nothing, as opposed to DBNull, also becomes 0 through CType.
                Me._pkno = CType(v, Int32)
            End If
        End If
        If dict.TryGetValue("employeeno", v) Then
            If v Is DBNull.Value Then
                Me._employeeno = Nothing
            Else
                ' A plain Nothing converts to an empty nullable through CType, the same result as
                ' DBNull.
                Me._employeeno = CType(v, System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("taxcodeno", v) Then
            If v Is DBNull.Value Then
                Me._taxcodeno = Nothing
            Else
                ' Writing the key directly leaves any cached Taxcode in place. Only loadTaxcode's
                ' key comparison replaces a mismatched object.
                Me._taxcodeno = CType(v, System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("glaccno", v) Then
            If v Is DBNull.Value Then
                Me._glaccno = Nothing
            Else
                Me._glaccno = CType(v, System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("payment_glaccno", v) Then
            If v Is DBNull.Value Then
                Me._payment_glaccno = Nothing
            Else
                Me._payment_glaccno = CType(v, System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("description", v) Then
            If v Is DBNull.Value Then
                Me._description = Nothing
            Else
                ' A string longer than 255 characters is stored whole, because the setter's
                ' truncation is not applied.
                Me._description = CType(v, String)
            End If
        End If
        If dict.TryGetValue("amount", v) Then
            If v Is DBNull.Value Then
                Me._amount = 0
            Else
                ' The amount is stored without the bounds check that the setter applies.
                Me._amount = CType(v, Decimal)
            End If
        End If
    End Sub
#End Region
#Region "Friend Function _ToDictionary() As Dictionary(Of String, Object)"
    ''' <summary>
    ''' Emits only the seven stored columns, not the navigation names listed in _Fields. An empty
    ''' nullable key is boxed as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(7)
        d("pkno") = _pkno
        d("employeeno") = _employeeno
        d("taxcodeno") = _taxcodeno
        d("glaccno") = _glaccno
        d("payment_glaccno") = _payment_glaccno
        d("description") = _description
        d("amount") = _amount
        Return d
    End Function
#End Region

#Region " SQL Loader "

    ''' <summary>
    ''' colidx maps column names to reader ordinals. Columns missing from the result set are skipped
    ''' and their fields left unchanged.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("pkno", i) Then
            If reader.IsDBNull(i) Then
                _pkno = 0
            Else
                _pkno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("employeeno", i) Then
            If reader.IsDBNull(i) Then
                _employeeno = Nothing
            Else
                ' A stored 0 stays 0 here, because the setter's zero-to-Nothing rule is not
                ' applied.
                _employeeno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("taxcodeno", i) Then
            If reader.IsDBNull(i) Then
                _taxcodeno = Nothing
            Else
                _taxcodeno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("glaccno", i) Then
            If reader.IsDBNull(i) Then
                _glaccno = Nothing
            Else
                ' glaccno and payment_glaccno are read from separate columns even though both
                ' refer to Glaccount.
                _glaccno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("payment_glaccno", i) Then
            If reader.IsDBNull(i) Then
                _payment_glaccno = Nothing
            Else
                _payment_glaccno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                ' The setter's 255-character limit is not applied on read.
                _description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("amount", i) Then
            If reader.IsDBNull(i) Then
                _amount = 0
            Else
                ' Only the upper bound is enforced on read, regardless of loading state. A value
                ' below MinValuePrecisionScale(12, 2) is kept as is, and neither case raises
                ' PropertyHasChanged.
                _amount = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
