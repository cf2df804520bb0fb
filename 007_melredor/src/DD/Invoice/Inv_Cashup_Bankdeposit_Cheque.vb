' Represents one cheque entry in a bank deposit as a data object tied to the
' INV_CASHUP_BANKDEPOSIT_CHEQUE table, keyed by bankdepositchequeno. Each field setter passes the
' new value through PropertyModify and reports a real change through PropertyHasChanged. The three
' nullable foreign keys (bankdepositno, custno and bankbranchno) each pair with a cached related
' object. That object is loaded from the _ddx context on demand, cleared whenever its key changes,
' and can be assigned through a set method that keeps key and object in step. Rows come in through
' _FromDictionary or _FromSQLReader, which write backing fields directly, and go out through
' _ToDictionary.
Imports melredor.Common
Imports melredor.Customer
Imports melredor.Invoice
Imports melredor.Main
Imports Newtonsoft.Json

Namespace DD.Invoice
''' <summary>
''' Data contract serialization only includes members marked DataMember, so the related-object
''' properties and the table metadata stay out of it.
''' </summary>
<Serializable()>
<Runtime.Serialization.DataContract()>
Public Class Inv_Cashup_Bankdeposit_Cheque
    Inherits DDbase

#Region " Constructors "

    ''' <summary>
    ''' The parameterless constructor leaves every field at its default. Values arrive later through
    ''' the setters, _FromDictionary or _FromSQLReader.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

#Region " Custom Code "


#End Region

#Region " Class Code "

#Region " Properties "

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "INV_CASHUP_BANKDEPOSIT_CHEQUE"
        End Get
    End Property

    ''' <summary>
    ''' Generic key access for the base class reads and writes bankdepositchequeno. A set therefore
    ''' goes through that property's change tracking, and the Object value is converted to Integer
    ''' at run time.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return bankdepositchequeno
        End Get
        Set(ByVal value As Object)
            bankdepositchequeno = value
        End Set
    End Property

    ''' <summary>
    ''' This must name the same column that __primarykey reads.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "bankdepositchequeno"
        End Get
    End Property

#Region " Field Properties "

    Public ReadOnly Property bankdepositchequeno_NiceID() As String
        Get
            Return bankdepositchequeno.ToString
        End Get
    End Property

    Dim _bankdepositchequeno As Integer

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property bankdepositchequeno() As Integer
        Get
            Return _bankdepositchequeno
        End Get
        Set(ByVal value As Integer)
            Dim changing As Boolean = False
            ' PropertyModify runs before the comparison, so the change check and the notification
            ' use the value it returns rather than the raw argument.
            value = PropertyModify("bankdepositchequeno", value)
            If _bankdepositchequeno <> value Then changing = True
            If changing Then
                _bankdepositchequeno = value
                PropertyHasChanged("bankdepositchequeno")
            End If

        End Set
    End Property

    Dim _bankdepositno As Integer?

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property bankdepositno() As Integer?
        Get
            Return _bankdepositno
        End Get
        Set(ByVal value As Integer?)
            ' Zero is treated as no reference and stored as Nothing. When value is already
            ' Nothing, the comparison yields Nothing, which If treats as false, so the value stays
            ' Nothing.
            If value = 0 Then value = Nothing
            Dim changing As Boolean = False
            value = PropertyModify("bankdepositno", value)
            ' A change is either clearing a key that had a value or storing a value that differs
            ' from the current one. Setting Nothing over Nothing, or 5 over 5, reports nothing.
            If Not value.HasValue Then
                If _bankdepositno.HasValue Then changing = True
            Else
                If Not value.Equals(_bankdepositno) Then changing = True
            End If
            If changing Then
                ' The referenced deposit must exist only when four things hold: a context is
                ' attached, the new value is not Nothing, the context is not loading, and
                ' __checkForeignExists is on. Otherwise any number is accepted unchecked.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Cashup_Bankdeposit)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("INV_CASHUP_BANKDEPOSIT #{0} Does Not Exist In Database [Inv_Cashup_Bankdeposit_Cheque]", value))
                End If

                ' Dropping the cached deposit makes Bankdeposit fetch the row for the new key
                ' instead of returning the object for the old one.
                _Bankdeposit = Nothing
                _bankdepositno = value
                PropertyHasChanged("bankdepositno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Cache for the related deposit row. Nothing means it has not been loaded or was cleared by a
    ''' key change.
    ''' </summary>
    Dim _Bankdeposit As melredor.Invoice.Inv_Cashup_Bankdeposit = Nothing

    <Runtime.Serialization.IgnoreDataMember(), ComponentModel.Browsable(True), JsonIgnore()> _
    Public Overridable ReadOnly Property Bankdeposit() As melredor.Invoice.Inv_Cashup_Bankdeposit
        Get
            ' With no key there is no related row, so Nothing is returned without touching the
            ' context or __AutoLoad.
            If Not _bankdepositno.HasValue Then Return Nothing
            ' An unloaded relation is fetched on first access only when __AutoLoad is set.
            ' Otherwise the caller must call loadBankdeposit first or get an exception. With
            ' __AutoLoad on and no context, loadBankdeposit returns quietly and this property
            ' yields Nothing.
            If _Bankdeposit Is Nothing Then
                If __AutoLoad Then
                    loadBankdeposit()
                Else
                    Throw New Exception("Attempted to access Bankdeposit before calling loadBankdeposit [INV_CASHUP_BANKDEPOSIT]")
                End If
            End If
            Return _Bankdeposit
        End Get
    End Property

    Public ReadOnly Property bankdepositno_NiceID() As String
        Get
            If Not bankdepositno.HasValue Then Return Nothing
            Return bankdepositno.ToString
        End Get
    End Property

    ''' <summary>
    ''' This only reports whether an object is cached. A key that is set with nothing loaded yet
    ''' still returns False.
    ''' </summary>
    Public Function isloadedBankdeposit() As Boolean
        If _Bankdeposit Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The cache is cleared but bankdepositno is kept, so the next access either reloads under
    ''' __AutoLoad or throws.
    ''' </summary>
    Public Sub unloadBankdeposit()
        _Bankdeposit = Nothing
    End Sub

    ''' <summary>
    ''' Fetches the deposit for the current key into the cache. reload forces a fetch even when a
    ''' matching object is cached, and cached asks the context for LoadCached instead of Load.
    ''' </summary>
    Public Sub loadBankdeposit(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim d = _ddx
        ' Without a context, auto-load mode gives up silently while explicit mode throws.
        If d Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadBankdeposit")
            End If
        End If
        If Not _bankdepositno.HasValue Then
            _Bankdeposit = Nothing
        Else
            ' A fetch happens in three cases: nothing is cached, reload is requested, or the
            ' cached object's key differs from the current key. The last case covers
            ' _FromDictionary changing the key behind an already loaded object.
            If _Bankdeposit Is Nothing OrElse reload OrElse _Bankdeposit.__primarykey <> _bankdepositno Then
                If cached Then
                    _Bankdeposit = d.LoadCached(Of melredor.Invoice.Inv_Cashup_Bankdeposit)(_bankdepositno)
                Else
                    _Bankdeposit = d.Load(Of melredor.Invoice.Inv_Cashup_Bankdeposit)(_bankdepositno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigns the related deposit object and takes bankdepositno from its key. Unlike the
    ''' bankdepositno setter, it skips PropertyModify and the existence check.
    ''' </summary>
    Public Sub setBankdeposit(ob As melredor.Invoice.Inv_Cashup_Bankdeposit)
        Dim changed As Boolean
        ' A change is assumed unless the very same instance is already cached; the comparison is
        ' by reference.
        If isloadedBankdeposit() Then
            If Bankdeposit IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Bankdeposit = ob
        ' Nothing clears the key, and the change flag keeps its earlier result. Clearing a
        ' relation that was never loaded therefore still reports a change.
        If ob Is Nothing Then
            _bankdepositno = Nothing
        ElseIf _bankdepositno.HasValue AndAlso _bankdepositno = ob.__primarykey Then
            changed = False
        Else
            ' The object's key becomes the new foreign key, converted with Convert.ToInt32.
            _bankdepositno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then
            ' The notification names the key column, the same name the bankdepositno setter
            ' reports.
            PropertyHasChanged("bankdepositno")
        End If
    End Sub


    Dim _custno As Integer?

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property custno() As Integer?
        Get
            Return _custno
        End Get
        Set(ByVal value As Integer?)
            ' The same zero-to-Nothing rule applies here: custno 0 means no customer.
            If value = 0 Then value = Nothing
            Dim changing As Boolean = False
            value = PropertyModify("custno", value)
            If Not value.HasValue Then
                If _custno.HasValue Then changing = True
            Else
                If Not value.Equals(_custno) Then changing = True
            End If
            If changing Then
                ' The customer row's existence is checked under the same conditions as the
                ' deposit.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Inv_Cashup_Bankdeposit_Cheque]", value))
                End If

                ' Clearing the cached customer makes Cust load the row for the new number.
                _Cust = Nothing
                _custno = value
                PropertyHasChanged("custno")
            End If

        End Set
    End Property

    Dim _Cust As melredor.Customer.Dbmaster = Nothing

    <Runtime.Serialization.IgnoreDataMember(), JsonIgnore(), ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Cust() As melredor.Customer.Dbmaster
        Get
            ' Same access rules as Bankdeposit: no key gives Nothing, and an unloaded object is
            ' either auto-loaded or raises an exception.
            If Not _custno.HasValue Then Return Nothing
            If _Cust Is Nothing Then
                If __AutoLoad Then
                    loadCust()
                Else
                    Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                End If
            End If
            Return _Cust
        End Get
    End Property

    Public ReadOnly Property custno_NiceID() As String
        Get
            If Not custno.HasValue Then Return Nothing
            Return custno.ToString
        End Get
    End Property

    Public Function isloadedCust() As Boolean
        If _Cust Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadCust()
        _Cust = Nothing
    End Sub

    ''' <summary>
    ''' Same fetch rules as loadBankdeposit, applied to the customer table type and custno.
    ''' </summary>
    Public Sub loadCust(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim d = _ddx
        If d Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadCust")
            End If
        End If
        If Not _custno.HasValue Then
            _Cust = Nothing
        Else
            If _Cust Is Nothing OrElse reload OrElse _Cust.__primarykey <> _custno Then
                If cached Then
                    _Cust = d.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
                Else
                    _Cust = d.Load(Of melredor.Customer.Dbmaster)(_custno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same key and object synchronisation as setBankdeposit, reporting custno when something
    ''' changed.
    ''' </summary>
    Public Sub setCust(ob As melredor.Customer.Dbmaster)
        Dim changed As Boolean
        If isloadedCust() Then
            If Cust IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Cust = ob
        If ob Is Nothing Then
            _custno = Nothing
        ElseIf _custno.HasValue AndAlso _custno = ob.__primarykey Then
            changed = False
        Else
            _custno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then
            PropertyHasChanged("custno")
        End If
    End Sub


    Dim _chequeno As String

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property chequeno() As String
        Get
            Return _chequeno
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False
            ' Text longer than 255 characters is cut to its first 255, so a 300-character cheque
            ' number keeps characters 1 to 255. Truncation alone marks the value as changing.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changing = True
            End If
            value = PropertyModify("chequeno", value)
            If value Is Nothing Then
                If _chequeno IsNot Nothing Then changing = True
            Else
                ' String.Equals here is ordinal and case-sensitive, so "a1" replacing "A1" counts
                ' as a change.
                If Not value.Equals(_chequeno) Then changing = True
            End If
            If changing Then
                _chequeno = value
                PropertyHasChanged("chequeno")
            End If

        End Set
    End Property

    Dim _customer_name As String

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property customer_name() As String
        Get
            Return _customer_name
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False
            ' customer_name has the same 255-character limit and is plain text, independent of
            ' custno and Cust.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changing = True
            End If
            value = PropertyModify("customer_name", value)
            If value Is Nothing Then
                If _customer_name IsNot Nothing Then changing = True
            Else
                If Not value.Equals(_customer_name) Then changing = True
            End If
            If changing Then
                _customer_name = value
                PropertyHasChanged("customer_name")
            End If

        End Set
    End Property

    Dim _bankbranchno As Integer?

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property bankbranchno() As Integer?
        Get
            Return _bankbranchno
        End Get
        Set(ByVal value As Integer?)
            ' Zero becomes Nothing, as for the other foreign keys.
            If value = 0 Then value = Nothing
            Dim changing As Boolean = False
            value = PropertyModify("bankbranchno", value)
            If Not value.HasValue Then
                If _bankbranchno.HasValue Then changing = True
            Else
                If Not value.Equals(_bankbranchno) Then changing = True
            End If
            If changing Then
                ' The branch's existence is checked against the bank-branch table under the same
                ' conditions as the other keys.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Bankbranches)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_BANKBRANCHES #{0} Does Not Exist In Database [Inv_Cashup_Bankdeposit_Cheque]", value))
                End If

                ' Clearing the cached branch forces Bankbranch to load the row matching the new
                ' number.
                _Bankbranch = Nothing
                _bankbranchno = value
                PropertyHasChanged("bankbranchno")
            End If

        End Set
    End Property

    Dim _Bankbranch As melredor.Common.C_Bankbranches = Nothing

    <JsonIgnore(), ComponentModel.Browsable(True), Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Bankbranch() As melredor.Common.C_Bankbranches
        Get
            ' Same access rules as Bankdeposit, applied to the branch relation.
            If Not _bankbranchno.HasValue Then Return Nothing
            If _Bankbranch Is Nothing Then
                If __AutoLoad Then
                    loadBankbranch()
                Else
                    Throw New Exception("Attempted to access Bankbranch before calling loadBankbranch [C_BANKBRANCHES]")
                End If
            End If
            Return _Bankbranch
        End Get
    End Property

    Public ReadOnly Property bankbranchno_NiceID() As String
        Get
            If Not bankbranchno.HasValue Then Return Nothing
            Return bankbranchno.ToString
        End Get
    End Property

    Public Function isloadedBankbranch() As Boolean
        If _Bankbranch Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadBankbranch()
        _Bankbranch = Nothing
    End Sub

    ''' <summary>
    ''' Same fetch rules as loadBankdeposit, applied to bankbranchno.
    ''' </summary>
    Public Sub loadBankbranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim d = _ddx
        If d Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadBankbranch")
            End If
        End If
        If Not _bankbranchno.HasValue Then
            _Bankbranch = Nothing
        Else
            If _Bankbranch Is Nothing OrElse reload OrElse _Bankbranch.__primarykey <> _bankbranchno Then
                If cached Then
                    _Bankbranch = d.LoadCached(Of melredor.Common.C_Bankbranches)(_bankbranchno)
                Else
                    _Bankbranch = d.Load(Of melredor.Common.C_Bankbranches)(_bankbranchno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same synchronisation as setBankdeposit, so bankbranchno follows the assigned branch object.
    ''' </summary>
    Public Sub setBankbranch(ob As melredor.Common.C_Bankbranches)
        Dim changed As Boolean
        If isloadedBankbranch() Then
            If Bankbranch IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Bankbranch = ob
        If ob Is Nothing Then
            _bankbranchno = Nothing
        ElseIf _bankbranchno.HasValue AndAlso _bankbranchno = ob.__primarykey Then
            changed = False
        Else
            _bankbranchno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then
            PropertyHasChanged("bankbranchno")
        End If
    End Sub


    Dim _bankbranchcode As String

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property bankbranchcode() As String
        Get
            Return _bankbranchcode
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False
            ' bankbranchcode is truncated like the other 255-character strings and is not tied to
            ' bankbranchno.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changing = True
            End If
            value = PropertyModify("bankbranchcode", value)
            If value Is Nothing Then
                If _bankbranchcode IsNot Nothing Then changing = True
            Else
                If Not value.Equals(_bankbranchcode) Then changing = True
            End If
            If changing Then
                _bankbranchcode = value
                PropertyHasChanged("bankbranchcode")
            End If

        End Set
    End Property

    Dim _cheque_amount As Decimal

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property cheque_amount() As Decimal
        Get
            Return _cheque_amount
        End Get
        Set(ByVal value As Decimal)
            Dim changing As Boolean = False
            ' Amounts are clamped to the bounds returned for precision 12 and scale 2 unless the
            ' attached context is loading. During a load the value passes through unclamped, and
            ' with no context clamping applies.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            ' Decimal comparison is numeric, so 10.0 replacing 10.00 is not a change.
            value = PropertyModify("cheque_amount", value)
            If _cheque_amount <> value Then changing = True
            If changing Then
                _cheque_amount = value
                PropertyHasChanged("cheque_amount")
            End If

        End Set
    End Property

    Dim _nota As String

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False
            ' nota has no length limit in this setter, unlike the other strings.
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If _nota IsNot Nothing Then changing = True
            Else
                If Not value.Equals(_nota) Then changing = True
            End If
            If changing Then
                _nota = value
                PropertyHasChanged("nota")
            End If

        End Set
    End Property

#End Region

#Region " Serialization Helper Code "


    ''' <summary>
    ''' Maps field names to their expected types for SanitizeDictionary. It also lists the relation
    ''' names, not just the columns, and the capacity argument is only an initial size.
    ''' </summary>
    Private Overloads Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(9)
        dict("bankdepositchequeno") = GetType(Integer)
        dict("bankdepositno") = GetType(Integer?)
        dict("Bankdeposit") = GetType(Integer?)
        dict("custno") = GetType(Integer?)
        dict("Cust") = GetType(Integer?)
        dict("chequeno") = GetType(String)
        dict("customer_name") = GetType(String)
        dict("bankbranchno") = GetType(Integer?)
        dict("Bankbranch") = GetType(Integer?)
        dict("bankbranchcode") = GetType(String)
        dict("cheque_amount") = GetType(Decimal)
        dict("nota") = GetType(String)
        Return dict
    End Function

    ''' <summary>
    ''' Shadows the base helper so sanitising uses this class's field map.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Loads values from a name-to-value map by writing backing fields directly. No PropertyModify,
    ''' notification, truncation, clamping or existence check runs, and keys absent from the map
    ''' leave their fields untouched. Cached related objects are not cleared, so a later load method
    ''' compares their keys against the new ones.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim ob As Object = Nothing
        If dict.TryGetValue("bankdepositchequeno", ob) Then
            ' DBNull becomes 0 for the non-nullable key and Nothing for the nullable fields. Any
            ' other value is converted to the field's type at run time.
            If ob Is DBNull.Value Then
                _bankdepositchequeno = 0
            Else
                _bankdepositchequeno = ob
            End If
        End If
        If dict.TryGetValue("bankdepositno", ob) Then
            If ob Is DBNull.Value Then
                _bankdepositno = Nothing
            Else
                _bankdepositno = ob
            End If
        End If
        If dict.TryGetValue("custno", ob) Then
            If ob Is DBNull.Value Then
                _custno = Nothing
            Else
                _custno = ob
            End If
        End If
        If dict.TryGetValue("chequeno", ob) Then
            If ob Is DBNull.Value Then
                _chequeno = Nothing
            Else
                _chequeno = ob
            End If
        End If
        If dict.TryGetValue("customer_name", ob) Then
            If ob Is DBNull.Value Then
                _customer_name = Nothing
            Else
                _customer_name = ob
            End If
        End If
        If dict.TryGetValue("bankbranchno", ob) Then
            If ob Is DBNull.Value Then
                _bankbranchno = Nothing
            Else
                _bankbranchno = ob
            End If
        End If
        If dict.TryGetValue("bankbranchcode", ob) Then
            If ob Is DBNull.Value Then
                _bankbranchcode = Nothing
            Else
                _bankbranchcode = ob
            End If
        End If
        If dict.TryGetValue("cheque_amount", ob) Then
            If ob Is DBNull.Value Then
                ' Assigning Nothing to a Decimal gives 0, so a DBNull amount reads back as 0.
                _cheque_amount = Nothing
            Else
                _cheque_amount = ob
            End If
        End If
        If dict.TryGetValue("nota", ob) Then
            If ob Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = ob
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the nine column fields are written, not the related objects. A nullable field with no
    ''' value is stored as Nothing, since boxing an empty Nullable yields Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(9)
        dict("bankdepositchequeno") = _bankdepositchequeno
        dict("bankdepositno") = _bankdepositno
        dict("custno") = _custno
        dict("chequeno") = _chequeno
        dict("customer_name") = _customer_name
        dict("bankbranchno") = _bankbranchno
        dict("bankbranchcode") = _bankbranchcode
        dict("cheque_amount") = _cheque_amount
        dict("nota") = _nota

        Return dict
    End Function

    ''' <summary>
    ''' Reads the reader's current row, using colidx to find each column's ordinal. Columns missing
    ''' from colidx leave their fields as they were, and like _FromDictionary it bypasses the
    ''' setters.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("bankdepositchequeno", i) Then
            If reader.IsDBNull(i) Then
                _bankdepositchequeno = 0
            Else
                ' GetInt32 expects an integer column; the reader throws if the stored type cannot
                ' be read that way.
                _bankdepositchequeno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("bankdepositno", i) Then
            If reader.IsDBNull(i) Then
                _bankdepositno = Nothing
            Else
                _bankdepositno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("custno", i) Then
            If reader.IsDBNull(i) Then
                _custno = Nothing
            Else
                _custno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("chequeno", i) Then
            If reader.IsDBNull(i) Then
                _chequeno = Nothing
            Else
                _chequeno = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("customer_name", i) Then
            If reader.IsDBNull(i) Then
                _customer_name = Nothing
            Else
                _customer_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("bankbranchno", i) Then
            If reader.IsDBNull(i) Then
                _bankbranchno = Nothing
            Else
                _bankbranchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("bankbranchcode", i) Then
            If reader.IsDBNull(i) Then
                _bankbranchcode = Nothing
            Else
                _bankbranchcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("cheque_amount", i) Then
            If reader.IsDBNull(i) Then
                ' A NULL amount is stored as 0, since Nothing assigned to a Decimal is zero.
                _cheque_amount = Nothing
            Else
                ' A stored amount above the bound for precision 12, scale 2 comes back as that
                ' bound, via Math.Min.
                _cheque_amount = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                _nota = Nothing
            Else
                ' nota is read as a string with no length handling, matching its setter.
                _nota = reader.GetString(i)
            End If
        End If
    End Sub

#End Region

#End Region

#End Region

End Class ' class Inv_Cashup_Bankdeposit_Cheque
End Namespace
