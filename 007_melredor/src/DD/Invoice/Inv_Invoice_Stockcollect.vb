' Maps one row of the INV_INVOICE_STOCKCOLLECT table, keyed by collectionno, to an object that
' holds a date, an invoice number, an employee number and signature data as an image and as text.
' Each property setter passes the incoming value through PropertyModify and calls
' PropertyHasChanged only when the stored value really differs. The invoiceno and empno setters
' can also check that the referenced record exists through the _ddx context before they accept the
' value. Linked records are cached in the _Invoice and _Emp fields, which are filled by the load
' methods or the set methods and cleared when the matching number changes. Bulk loading from a
' dictionary or a data reader writes the backing fields directly, so it raises no change
' notifications and runs no checks.
#If Not _MobileBuild Then
Imports BackendServiceClient.PortalServices
#End If

Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace DD.Invoice

<Serializable()> _
<DataContract> _
Public Class Inv_Invoice_Stockcollect : Inherits DDbase

    <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
        Get
            Return "INV_INVOICE_STOCKCOLLECT"
        End Get
    End Property

    ''' <summary>
    ''' Routes the base class's generic key through the collectionno property, so setting the key
    ''' goes through PropertyModify and the change notification. The Object value is converted to
    ''' Integer on assignment.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey As Object
        Get
            Return collectionno
        End Get
        Set(value As Object)
            collectionno = value
        End Set
    End Property

    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "collectionno"
        End Get
    End Property

#Region "Property: collectionno"

    ''' <summary>
    ''' Renders the key as text. An unsaved object whose key is still 0 gives "0".
    ''' </summary>
    Public ReadOnly Property collectionno_NiceID As String
        Get
            Return collectionno.ToString
        End Get
    End Property

    Private _collectionno As Integer
    <DataMember()> Public Overridable Property collectionno As Integer
        Get
            Return _collectionno
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            ' PropertyModify runs before the comparison, so the value it returns is the one that
            ' is compared and stored.
            value = PropertyModify("collectionno", value)
            If _collectionno <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _collectionno = value
                PropertyHasChanged("collectionno")
            End If
        End Set
    End Property
#End Region

#Region "Property: datum"

    Private _datum As Nullable(Of DateTime)
    <DataMember()> Public Overridable Property datum As Nullable(Of DateTime)
        Get
            Return _datum
        End Get
        Set(value As Nullable(Of DateTime))
            Dim hasChanged As Boolean = False
            ' An empty value counts as a change only when a date was stored before. A non-empty
            ' value is compared with Nullable.Equals, which compares the wrapped dates, so
            ' assigning the same date again raises nothing.
            value = PropertyModify("datum", value)
            If Not value.HasValue Then
                If _datum.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_datum) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _datum = value
                PropertyHasChanged("datum")
            End If
        End Set
    End Property
#End Region

#Region "Property: invoiceno"

    Private _invoiceno As Nullable(Of Integer)
    <DataMember()> Public Overridable Property invoiceno As Nullable(Of Integer)
        Get
            Return _invoiceno
        End Get
        Set(value As Nullable(Of Integer))
            'Force Nulls rather than 0 values - Assume Zero is an error not a value
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("invoiceno", value)
            If Not value.HasValue Then
                If _invoiceno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_invoiceno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                ' The existence check runs only when a context is attached, the value is non-null,
                ' the context is not loading and __checkForeignExists is set. The exception is
                ' thrown before any field is written, so a failed assignment leaves the old
                ' invoice number and cached invoice in place.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Inv_Invoice_Stockcollect]", value))
                    End If
                End If
                ' Clears the cached invoice so that the next read of Invoice cannot return the
                ' record for the old number.
                _Invoice = Nothing
                _invoiceno = value
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property

    Private _Invoice As Global.melredor.Invoice.Inv_Invoice = Nothing
    ''' <summary>
    ''' Linked record in the table: INV_INVOICE
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    <IgnoreDataMember()> <System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Invoice As Global.melredor.Invoice.Inv_Invoice
        Get
            ' With no invoice number the property returns Nothing without loading. If __AutoLoad
            ' is set but no context is attached, loadInvoice exits quietly and this still returns
            ' Nothing.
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
            If Not invoiceno.HasValue Then Return Nothing
            Return invoiceno.ToString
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
    ''' Loads the invoice when none is cached, when reload is passed, or when the cached record's
    ''' key no longer matches _invoiceno. For example, a cached invoice 12 with _invoiceno now 15 is
    ''' replaced. The key match matters because _FromDictionary and _FromSQLReader change _invoiceno
    ''' without clearing _Invoice. The cached flag chooses LoadCached over Load.
    ''' </summary>
    Public Sub loadInvoice(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' With auto-load on, a missing context is not an error and the link simply stays
            ' unloaded.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadInvoice")
        End If
        If Not _invoiceno.HasValue Then
            _Invoice = Nothing
            Exit Sub
        End If
        If _Invoice Is Nothing OrElse reload OrElse _Invoice.__primarykey <> _invoiceno Then
            If cached Then
                _Invoice = ddx.LoadCached(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
            Else
                _Invoice = ddx.Load(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Links an invoice object directly and takes the number from its key. This skips
    ''' PropertyModify and the existence check.
    ''' </summary>
    Public Sub setInvoice(ob As Global.melredor.Invoice.Inv_Invoice)
        Dim hasChanged As Boolean = False
        If isloadedInvoice Then
            ' Setting the same object that is already loaded is not a change.
            If Not Me.Invoice Is ob Then hasChanged = True Else hasChanged = False
        Else
            hasChanged = True
        End If
        _Invoice = ob
        ' Passing Nothing clears the number. If nothing was loaded, hasChanged stays True from
        ' above, so this notifies even when the number was already empty.
        If ob Is Nothing Then
            _invoiceno = Nothing
        ElseIf _invoiceno.HasValue AndAlso _invoiceno = ob.__primarykey Then
            hasChanged = False
        Else
            ' The key is converted with Convert.ToInt32, so a key that is not numeric throws here,
            ' after _Invoice has already been replaced.
            _invoiceno = Convert.ToInt32(ob.__primarykey)
            hasChanged = True
        End If
        If hasChanged Then PropertyHasChanged("invoiceno")
    End Sub
#End Region

#Region "Property: signature_image"

    Private _signature_image As Byte()
    <DataMember()> Public Overridable Property signature_image As Byte()
        Get
            Return _signature_image
        End Get
        Set(value As Byte())
            Dim hasChanged As Boolean = False
            ' The array is not compared with the old one. Every assignment, even of the same array
            ' or of Nothing, is stored and reported as a change.
            value = PropertyModify("signature_image", value)
            hasChanged = True
            If hasChanged Then
                _signature_image = value
                PropertyHasChanged("signature_image")
            End If
        End Set
    End Property
#End Region

#Region "Property: signature_data"

    Private _signature_data As String
    <DataMember()> Public Overridable Property signature_data As String
        Get
            Return _signature_data
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            ' Compares with String.Equals, which is ordinal and case-sensitive. A switch from null
            ' to "" counts as a change, while null to null does not.
            value = PropertyModify("signature_data", value)
            If value Is Nothing Then
                If _signature_data IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_signature_data) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _signature_data = value
                PropertyHasChanged("signature_data")
            End If
        End Set
    End Property
#End Region

#Region "Property: empno"

    Private _empno As Nullable(Of Integer)
    <DataMember()> Public Overridable Property empno As Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(value As Nullable(Of Integer))
            'Force Nulls rather than 0 values - Assume Zero is an error not a value
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("empno", value)
            If Not value.HasValue Then
                If _empno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_empno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                ' Uses the same guard as invoiceno but checks against EMPLOYEES, and it throws
                ' before any state changes.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Invoice_Stockcollect]", value))
                    End If
                End If
                ' Drops the cached employee so that Emp reloads for the new number.
                _Emp = Nothing
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    Private _Emp As Global.melredor.Employee.Employees = Nothing
    ''' <summary>
    ''' Linked record in the table: EMPLOYEES
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    <IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Emp As Global.melredor.Employee.Employees
        Get
            ' Returns Nothing when there is no employee number. Otherwise it loads on demand when
            ' __AutoLoad is set, and throws if the record is not yet loaded and auto-load is off.
            If Not _empno.HasValue Then Return Nothing
            If _Emp Is Nothing Then
                If __AutoLoad Then
                    loadEmp()
                Else
                    Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If
            Return _Emp
        End Get
    End Property

    Public ReadOnly Property empno_NiceID As String
        Get
            If Not empno.HasValue Then Return Nothing
            Return empno.ToString
        End Get
    End Property

    Public Function isloadedEmp() As Boolean
        If _Emp Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEmp()
        _Emp = Nothing
    End Sub

    ''' <summary>
    ''' Follows the same rules as loadInvoice. The key comparison catches a cached employee left
    ''' over after a bulk load changed _empno.
    ''' </summary>
    Public Sub loadEmp(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadEmp")
        End If
        If Not _empno.HasValue Then
            _Emp = Nothing
            Exit Sub
        End If
        If _Emp Is Nothing OrElse reload OrElse _Emp.__primarykey <> _empno Then
            If cached Then
                _Emp = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_empno)
            Else
                _Emp = ddx.Load(Of Global.melredor.Employee.Employees)(_empno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rules as setInvoice. Passing Nothing clears _empno, and an object whose key
    ''' equals the current number raises no notification.
    ''' </summary>
    Public Sub setEmp(ob As Global.melredor.Employee.Employees)
        Dim hasChanged As Boolean = False
        If isloadedEmp Then
            If Not Emp Is ob Then hasChanged = True Else hasChanged = False
        Else
            hasChanged = True
        End If
        _Emp = ob
        If ob Is Nothing Then
            _empno = Nothing
        ElseIf _empno.HasValue AndAlso _empno = ob.__primarykey Then
            hasChanged = False
        Else
            _empno = Convert.ToInt32(ob.__primarykey)
            hasChanged = True
        End If
        If hasChanged Then PropertyHasChanged("empno")
    End Sub
#End Region


    ''' <summary>
    ''' Builds the name-to-type map that _SanitizeDictionary passes to SanitizeDictionary. It is
    ''' rebuilt on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(6)
        ret("collectionno") = GetType(Integer)
        ret("datum") = GetType(Nullable(Of DateTime))
        ret("invoiceno") = GetType(Nullable(Of Integer))
        ret("Invoice") = GetType(Nullable(Of Integer))
        ret("signature_image") = GetType(Byte())
        ret("signature_data") = GetType(String)
        ret("empno") = GetType(Nullable(Of Integer))
        ret("Emp") = GetType(Nullable(Of Integer))
        Return ret
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Only keys present in the dictionary are written, and missing keys leave their fields
    ''' untouched. Values go straight into the backing fields, so this bypasses PropertyModify,
    ''' change notification, the zero-to-null rule and the existence checks. Cached linked records
    ''' are kept as they are.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' Sanitizing happens before any field is read, so every later lookup sees the sanitized
        ' dictionary.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim value As Object = Nothing
        If dict.TryGetValue("collectionno", value) Then
            ' A DBNull becomes Nothing. For the non-nullable Integer key that means 0, not null.
            If value Is DBNull.Value Then
                _collectionno = Nothing
            Else
                ' The Object value is converted implicitly to the field's type at run time, so a
                ' value of an incompatible type throws here.
                _collectionno = value
            End If
        End If
        If dict.TryGetValue("datum", value) Then
            If value Is DBNull.Value Then
                _datum = Nothing
            Else
                _datum = value
            End If
        End If
        If dict.TryGetValue("invoiceno", value) Then
            If value Is DBNull.Value Then
                _invoiceno = Nothing
            Else
                _invoiceno = value
            End If
        End If
        If dict.TryGetValue("signature_image", value) Then
            If value Is DBNull.Value Then
                _signature_image = Nothing
            Else
                _signature_image = value
            End If
        End If
        If dict.TryGetValue("signature_data", value) Then
            If value Is DBNull.Value Then
                _signature_data = Nothing
            Else
                _signature_data = value
            End If
        End If
        If dict.TryGetValue("empno", value) Then
            If value Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the raw field values under their column names. Empty nullables box to Nothing, and
    ''' the linked Invoice and Emp objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(6)
        ret("collectionno") = _collectionno
        ret("datum") = _datum
        ret("invoiceno") = _invoiceno
        ret("signature_image") = _signature_image
        ret("signature_data") = _signature_data
        ret("empno") = _empno
        Return ret
    End Function


    ''' <summary>
    ''' colidx maps column names to reader ordinals, so columns absent from the result set are
    ''' skipped and their fields keep their current values. Like _FromDictionary, this writes the
    ''' fields directly, with no notifications or checks.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim ordinal As Integer = 0
        If colidx.TryGetValue("collectionno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _collectionno = Nothing
            Else
                ' Uses the typed getters, so a column whose provider type differs from the
                ' expected one throws here rather than being converted.
                _collectionno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("datum", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _datum = Nothing
            Else
                _datum = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("invoiceno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _invoiceno = Nothing
            Else
                _invoiceno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("signature_image", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _signature_image = Nothing
            Else
                ' The image column is read with GetValue and converted to a byte array on
                ' assignment, since there is no typed getter for a whole binary value.
                _signature_image = reader.GetValue(ordinal)
            End If
        End If
        If colidx.TryGetValue("signature_data", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _signature_data = Nothing
            Else
                ' The text signature is read as a string, and a database NULL becomes Nothing
                ' rather than an empty string.
                _signature_data = reader.GetString(ordinal)
            End If
        End If
        ' A stored 0 in empno is kept as 0 here, because the zero-to-null rule applies only in the
        ' property setter.
        If colidx.TryGetValue("empno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(ordinal)
            End If
        End If
    End Sub

End Class

End Namespace
