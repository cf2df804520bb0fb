' Adds Dbmaster's column properties for satisfaction, service contract, two statuses, title, scan
' flags, server number, phone, till notice and username. Every setter runs the incoming value
' through PropertyModify, compares the result with the backing field, and calls PropertyHasChanged
' only on a real change. Each nullable key setter maps 0 to Nothing, can verify the target row
' through _ddx.Exists, and drops the cached related entity. The matching getter or load method
' then fetches that entity from _ddx by the key, while each set method copies an entity's
' __primarykey back into the key. The _ddx context must be set before any load.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports melredor.DD.Linq.Query
Imports Newtonsoft.Json

Namespace DD.Customer

Partial Public Class Dbmaster
    Inherits DDbase

    ''' <summary>
    ''' Nullable key to a Dbsatisfaction row, where Nothing means no link; the setter,
    ''' loadSatisfaction and setSatisfaction keep the cached entity in _Satisfaction in step with
    ''' it.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property satisfactionno() As Nullable(Of Integer)
        Get
            Return _satisfactionno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero counts as no link: setting 0 while the key is 5 stores Nothing and raises a
            ' change, while setting 0 or Nothing when the key is already empty does nothing.
            If value Is Nothing OrElse value = 0 Then value = Nothing
            Dim notifyExists As Boolean = False
            ' The value PropertyModify returns, not the caller's value, is what gets compared,
            ' validated and stored.
            value = PropertyModify("satisfactionno", value)
            ' Nullable Equals compares by value, so setting 5 when the key is already 5 neither
            ' validates nor notifies.
            If value Is Nothing Then
                If _satisfactionno IsNot Nothing Then
                    notifyExists = True
                End If
            ElseIf Not value.Equals(_satisfactionno) Then
                notifyExists = True
            End If
            If notifyExists Then
                ' Existence is checked only when there is a context and a non-empty key, _loading
                ' is off and __checkForeignExists is on; the non-short-circuit And evaluates both
                ' flags. The throw comes before any field is touched, so a rejected key leaves the
                ' old key and cached entity in place.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbsatisfaction)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBSATISFACTION #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Dropping the cached entity makes the next Satisfaction read or loadSatisfaction
                ' call fetch the row for the new key instead of returning the old one.
                _Satisfaction = Nothing
                _satisfactionno = value
                PropertyHasChanged("satisfactionno")
            End If
        End Set
    End Property


    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
    <Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()>
    Public Overridable ReadOnly Property Satisfaction() As Global.melredor.Customer.Dbsatisfaction
        Get
            ' Reads as "if the key is Nothing". With no key there is nothing to load, so no
            ' exception is thrown even when __AutoLoad is off.
            If Not _satisfactionno IsNot Nothing Then Return Nothing
            If _Satisfaction Is Nothing Then
                ' With __AutoLoad on, a missing entity is loaded on demand, and if _ddx is unset,
                ' loadSatisfaction returns quietly and this getter yields Nothing. With it off,
                ' callers must call loadSatisfaction first.
                If __AutoLoad Then
                    loadSatisfaction()
                Else
                    Throw New Exception("Attempted to access Satisfaction before calling loadSatisfaction [DBSATISFACTION]")
                End If
            End If
            Return _Satisfaction
        End Get
    End Property

    ''' <summary>
    ''' Gives the key as text, so 12 gives "12"; an empty key gives Nothing.
    ''' </summary>
    Public ReadOnly Property satisfactionno_NiceID() As String
        Get
            If satisfactionno Is Nothing Then Return Nothing
            Return satisfactionno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Only tells whether an entity is cached; it does not check that the entity's key still
    ''' matches satisfactionno.
    ''' </summary>
    Public Function isloadedSatisfaction() As Boolean
        If _Satisfaction Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Clears only the cached entity and keeps the key, so a later Satisfaction read reloads under
    ''' __AutoLoad or throws otherwise.
    ''' </summary>
    Public Sub unloadSatisfaction()
        _Satisfaction = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when the cached entity already matches the key; cached
    ''' selects the context's LoadCached over Load.
    ''' </summary>
    Public Sub loadSatisfaction(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim tmp As MelreDorContext = _ddx
        ' Without a context, the quiet return under __AutoLoad lets the Satisfaction getter fall
        ' through to Nothing; without __AutoLoad the missing context is an error.
        If tmp Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadSatisfaction")
        End If
        ' An empty key also clears any leftover entity, so the entity cannot outlive the link.
        If _satisfactionno Is Nothing Then
            _Satisfaction = Nothing
            Exit Sub
        End If
        ' A cached entity is reused only when reload is False and its __primarykey equals the
        ' current key. An entity for another key, say 3 while the key is now 7, is replaced by a
        ' fetch for 7.
        If _Satisfaction IsNot Nothing Then
            If reload = False Then
                If _Satisfaction IsNot Nothing AndAlso _Satisfaction.__primarykey = _satisfactionno Then Exit Sub
            End If
        End If
        If cached Then
            _Satisfaction = tmp.LoadCached(Of Global.melredor.Customer.Dbsatisfaction)(_satisfactionno)
        Else
            _Satisfaction = tmp.Load(Of Global.melredor.Customer.Dbsatisfaction)(_satisfactionno)
        End If
    End Sub
    ''' <summary>
    ''' Links an entity directly, writing the backing fields rather than calling the satisfactionno
    ''' setter, so PropertyModify, the zero-to-Nothing mapping and the existence check do not run
    ''' here.
    ''' </summary>
    Public Sub setSatisfaction(ob As Global.melredor.Customer.Dbsatisfaction)
        Dim dochanged As Boolean
        ' First guess at a change: a different instance from the one cached, or nothing cached at
        ' all, counts as changed. This guess decides the result only when ob is Nothing.
        If isloadedSatisfaction() Then
            If (Satisfaction IsNot ob) Then
                dochanged = True
            Else
                dochanged = False
            End If
        Else
            dochanged = True
        End If
        ' The passed entity is cached as given, with no reload from _ddx.
        _Satisfaction = ob
        If ob Is Nothing Then
            _satisfactionno = Nothing
        Else
            ' For a non-null ob the key decides alone: a key of 7 and an ob.__primarykey of 7 give
            ' no notification even for a different instance. Any other key is converted with
            ' Convert.ToInt32, stored, and raises a change.
            If _satisfactionno IsNot Nothing AndAlso _satisfactionno = ob.__primarykey Then
                dochanged = False
            Else
                _satisfactionno = Convert.ToInt32(ob.__primarykey)
                dochanged = True
            End If
        End If
        ' Notifies under the key's name; the entity property itself carries IgnoreDataMember and
        ' JsonIgnore.
        If dochanged Then PropertyHasChanged("satisfactionno")
    End Sub
    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    <DataMember()> _
    Public Overridable Property scancreditapp() As Boolean
        Get
            Return _scancreditapp
        End Get
        Set(ByVal value As Boolean)
            Dim notifyExists As Boolean = False
            ' A Boolean flag has no Nothing case and no normalisation, so it stores and notifies
            ' only when the value PropertyModify returns differs from _scancreditapp.
            value = PropertyModify("scancreditapp", value)
            ' For a Boolean, <> is a plain value compare, so assigning True when the flag is
            ' already True leaves the field and listeners untouched.
            If _scancreditapp <> value Then notifyExists = True
            If notifyExists Then
                _scancreditapp = value
                PropertyHasChanged("scancreditapp")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property scanguarantee() As Boolean
        Get
            Return _scanguarantee
        End Get
        Set(ByVal value As Boolean)
            Dim notifyExists As Boolean = False
            ' Uses the same compare-then-notify rule as scancreditapp, applied to _scanguarantee.
            value = PropertyModify("scanguarantee", value)
            If _scanguarantee <> value Then notifyExists = True
            If notifyExists Then
                _scanguarantee = value
                PropertyHasChanged("scanguarantee")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property scaniddocument() As Boolean
        Get
            Return _scaniddocument
        End Get
        Set(ByVal value As Boolean)
            Dim notifyExists As Boolean = False
            ' PropertyModify may alter the flag before the compare, so the stored _scaniddocument
            ' can differ from what the caller passed.
            value = PropertyModify("scaniddocument", value)
            If _scaniddocument <> value Then notifyExists = True
            If notifyExists Then
                _scaniddocument = value
                PropertyHasChanged("scaniddocument")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property scanlease() As Boolean
        Get
            Return _scanlease
        End Get
        Set(ByVal value As Boolean)
            Dim notifyExists As Boolean = False
            ' Uses the same rule for _scanlease: no notification unless the returned value
            ' differs.
            value = PropertyModify("scanlease", value)
            If _scanlease <> value Then notifyExists = True
            If notifyExists Then
                _scanlease = value
                PropertyHasChanged("scanlease")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property scanproofaddres() As Boolean
        Get
            Return _scanproofaddres
        End Get
        Set(ByVal value As Boolean)
            Dim notifyExists As Boolean = False
            ' Uses the same rule for _scanproofaddres.
            value = PropertyModify("scanproofaddres", value)
            If _scanproofaddres <> value Then notifyExists = True
            If notifyExists Then
                _scanproofaddres = value
                PropertyHasChanged("scanproofaddres")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property scanrental() As Boolean
        Get
            Return _scanrental
        End Get
        Set(ByVal value As Boolean)
            Dim notifyExists As Boolean = False
            ' Uses the same rule for _scanrental.
            value = PropertyModify("scanrental", value)
            If _scanrental <> value Then notifyExists = True
            If notifyExists Then
                _scanrental = value
                PropertyHasChanged("scanrental")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property scansundries() As Boolean
        Get
            Return _scansundries
        End Get
        Set(ByVal value As Boolean)
            Dim notifyExists As Boolean = False
            ' Uses the same rule for _scansundries.
            value = PropertyModify("scansundries", value)
            If _scansundries <> value Then notifyExists = True
            If notifyExists Then
                _scansundries = value
                PropertyHasChanged("scansundries")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property scansurety() As Boolean
        Get
            Return _scansurety
        End Get
        Set(ByVal value As Boolean)
            Dim notifyExists As Boolean = False
            ' Uses the same rule for _scansurety.
            value = PropertyModify("scansurety", value)
            If _scansurety <> value Then notifyExists = True
            If notifyExists Then
                _scansurety = value
                PropertyHasChanged("scansurety")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal value As Integer)
            Dim notifyExists As Boolean = False
            ' serverno is a plain Integer, unlike the nullable keys, so 0 is stored as a real
            ' value and no row existence is checked.
            value = PropertyModify("serverno", value)
            If _serverno <> value Then notifyExists = True
            If notifyExists Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key to a Db_Service_Contract row, handled like satisfactionno and backed by the
    ''' cached entity in _Servicecontract.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property servicecontractno() As Nullable(Of Integer)
        Get
            Return _servicecontractno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero maps to Nothing here as well, so assigning 0 clears the service contract link.
            If value Is Nothing OrElse value = 0 Then value = Nothing
            Dim notifyExists As Boolean = False
            value = PropertyModify("servicecontractno", value)
            If value Is Nothing Then
                If _servicecontractno IsNot Nothing Then
                    notifyExists = True
                End If
            ElseIf Not value.Equals(_servicecontractno) Then
                notifyExists = True
            End If
            If notifyExists Then
                ' A contract id that Exists rejects raises DatabaseNotFoundException naming
                ' DB_SERVICE_CONTRACT, before any field changes.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Db_Service_Contract)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DB_SERVICE_CONTRACT #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Cleared so that Servicecontract fetches the contract for the new key on its next
                ' read.
                _Servicecontract = Nothing
                _servicecontractno = value
                PropertyHasChanged("servicecontractno")
            End If
        End Set
    End Property


    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
    <Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()>
    Public Overridable ReadOnly Property Servicecontract() As Global.melredor.Customer.Db_Service_Contract
        Get
            ' No key means no contract and no exception, whatever __AutoLoad is.
            If Not _servicecontractno IsNot Nothing Then Return Nothing
            If _Servicecontract Is Nothing Then
                ' Loads on demand only under __AutoLoad; otherwise loadServicecontract must run
                ' first or this read throws.
                If __AutoLoad Then
                    loadServicecontract()
                Else
                    Throw New Exception("Attempted to access Servicecontract before calling loadServicecontract [DB_SERVICE_CONTRACT]")
                End If
            End If
            Return _Servicecontract
        End Get
    End Property

    ''' <summary>
    ''' Gives the key as text, or Nothing when the key is empty.
    ''' </summary>
    Public ReadOnly Property servicecontractno_NiceID() As String
        Get
            If servicecontractno Is Nothing Then Return Nothing
            Return servicecontractno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' True whenever an entity is cached, even one left from an earlier key after the backing field
    ''' changed.
    ''' </summary>
    Public Function isloadedServicecontract() As Boolean
        If _Servicecontract Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadServicecontract()
        _Servicecontract = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the contract for _servicecontractno through _ddx, with reload and cached working as
    ''' in loadSatisfaction.
    ''' </summary>
    Public Sub loadServicecontract(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim tmp As MelreDorContext = _ddx
        If tmp Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadServicecontract")
        End If
        If _servicecontractno Is Nothing Then
            _Servicecontract = Nothing
            Exit Sub
        End If
        ' Skips the fetch only when the cached contract's __primarykey equals the current key and
        ' no reload was asked for.
        If _Servicecontract IsNot Nothing Then
            If reload = False Then
                If _Servicecontract IsNot Nothing AndAlso _Servicecontract.__primarykey = _servicecontractno Then Exit Sub
            End If
        End If
        If cached Then
            _Servicecontract = tmp.LoadCached(Of Global.melredor.Customer.Db_Service_Contract)(_servicecontractno)
        Else
            _Servicecontract = tmp.Load(Of Global.melredor.Customer.Db_Service_Contract)(_servicecontractno)
        End If
    End Sub
    ''' <summary>
    ''' Sets the link from an entity without validation; when ob is not Nothing, the key comparison
    ''' below decides the notification.
    ''' </summary>
    Public Sub setServicecontract(ob As Global.melredor.Customer.Db_Service_Contract)
        Dim dochanged As Boolean
        If isloadedServicecontract() Then
            If (Servicecontract IsNot ob) Then
                dochanged = True
            Else
                dochanged = False
            End If
        Else
            dochanged = True
        End If
        _Servicecontract = ob
        ' Passing Nothing clears the key and usually notifies, even when the key was already empty
        ' and nothing was cached, because the not-loaded branch set dochanged to True.
        If ob Is Nothing Then
            _servicecontractno = Nothing
        Else
            If _servicecontractno IsNot Nothing AndAlso _servicecontractno = ob.__primarykey Then
                dochanged = False
            Else
                ' A new or different key is converted with Convert.ToInt32 and always notifies.
                _servicecontractno = Convert.ToInt32(ob.__primarykey)
                dochanged = True
            End If
        End If
        If dochanged Then PropertyHasChanged("servicecontractno")
    End Sub
    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    <DataMember()> _
    Public Overridable Property statusno1() As Nullable(Of Integer)
        Get
            Return _statusno1
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero is treated as no status and stored as Nothing.
            If value Is Nothing OrElse value = 0 Then value = Nothing
            Dim notifyExists As Boolean = False
            value = PropertyModify("statusno1", value)
            If value Is Nothing Then
                If _statusno1 IsNot Nothing Then
                    notifyExists = True
                End If
            ElseIf Not value.Equals(_statusno1) Then
                notifyExists = True
            End If
            If notifyExists Then
                ' This check applies only outside loading and when __checkForeignExists is set; a
                ' failure names DBSTATUS1 and leaves the key unchanged.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbstatus1)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBSTATUS1 #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Cleared so the Status1 getter does not return the entity for the previous key.
                _Status1 = Nothing
                _statusno1 = value
                PropertyHasChanged("statusno1")
            End If
        End Set
    End Property


    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
    <Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()>
    Public Overridable ReadOnly Property Status1() As Global.melredor.Customer.Dbstatus1
        Get
            ' An empty statusno1 returns Nothing before any load is tried.
            If Not _statusno1 IsNot Nothing Then Return Nothing
            If _Status1 Is Nothing Then
                If __AutoLoad Then
                    loadStatus1()
                Else
                    Throw New Exception("Attempted to access Status1 before calling loadStatus1 [DBSTATUS1]")
                End If
            End If
            Return _Status1
        End Get
    End Property

    Public ReadOnly Property statusno1_NiceID() As String
        Get
            If statusno1 Is Nothing Then Return Nothing
            Return statusno1.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Checks only whether an entity is cached, not whether it matches statusno1.
    ''' </summary>
    Public Function isloadedStatus1() As Boolean
        If _Status1 Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadStatus1()
        _Status1 = Nothing
    End Sub
    ''' <summary>
    ''' Loads Status1 by _statusno1; the reload flag forces a fetch even when a matching entity is
    ''' already cached.
    ''' </summary>
    Public Sub loadStatus1(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim tmp As MelreDorContext = _ddx
        If tmp Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadStatus1")
        End If
        If _statusno1 Is Nothing Then
            _Status1 = Nothing
            Exit Sub
        End If
        ' Reuses the cached Status1 only when its __primarykey matches _statusno1.
        If _Status1 IsNot Nothing Then
            If reload = False Then
                If _Status1 IsNot Nothing AndAlso _Status1.__primarykey = _statusno1 Then Exit Sub
            End If
        End If
        If cached Then
            _Status1 = tmp.LoadCached(Of Global.melredor.Customer.Dbstatus1)(_statusno1)
        Else
            _Status1 = tmp.Load(Of Global.melredor.Customer.Dbstatus1)(_statusno1)
        End If
    End Sub
    ''' <summary>
    ''' Bypasses the statusno1 setter, so PropertyModify and the existence check are skipped.
    ''' </summary>
    Public Sub setStatus1(ob As Global.melredor.Customer.Dbstatus1)
        Dim dochanged As Boolean
        If isloadedStatus1() Then
            If (Status1 IsNot ob) Then
                dochanged = True
            Else
                dochanged = False
            End If
        Else
            dochanged = True
        End If
        _Status1 = ob
        If ob Is Nothing Then
            _statusno1 = Nothing
        Else
            ' With matching keys (for example 4 and 4) no change is raised even if ob is a new
            ' instance.
            If _statusno1 IsNot Nothing AndAlso _statusno1 = ob.__primarykey Then
                dochanged = False
            Else
                _statusno1 = Convert.ToInt32(ob.__primarykey)
                dochanged = True
            End If
        End If
        If dochanged Then PropertyHasChanged("statusno1")
    End Sub
    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    <DataMember()> _
    Public Overridable Property statusno2() As Nullable(Of Integer)
        Get
            Return _statusno2
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero is again mapped to Nothing before PropertyModify runs.
            If value Is Nothing OrElse value = 0 Then value = Nothing
            Dim notifyExists As Boolean = False
            value = PropertyModify("statusno2", value)
            If value Is Nothing Then
                If _statusno2 IsNot Nothing Then
                    notifyExists = True
                End If
            ElseIf Not value.Equals(_statusno2) Then
                notifyExists = True
            End If
            If notifyExists Then
                ' A failed check throws with DBSTATUS2 in the message and leaves _statusno2 and
                ' _Status2 untouched.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbstatus2)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBSTATUS2 #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Cleared so the next Status2 read or loadStatus2 call fetches the row for the new
                ' key.
                _Status2 = Nothing
                _statusno2 = value
                PropertyHasChanged("statusno2")
            End If
        End Set
    End Property


    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
    <Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()>
    Public Overridable ReadOnly Property Status2() As Global.melredor.Customer.Dbstatus2
        Get
            ' With no key, Status2 is Nothing without consulting __AutoLoad.
            If Not _statusno2 IsNot Nothing Then Return Nothing
            If _Status2 Is Nothing Then
                ' Loads on demand under __AutoLoad; otherwise loadStatus2 must be called first or
                ' this read throws.
                If __AutoLoad Then
                    loadStatus2()
                Else
                    Throw New Exception("Attempted to access Status2 before calling loadStatus2 [DBSTATUS2]")
                End If
            End If
            Return _Status2
        End Get
    End Property

    Public ReadOnly Property statusno2_NiceID() As String
        Get
            If statusno2 Is Nothing Then Return Nothing
            Return statusno2.ToString()
        End Get
    End Property

    Public Function isloadedStatus2() As Boolean
        If _Status2 Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadStatus2()
        _Status2 = Nothing
    End Sub
    ''' <summary>
    ''' Loads Status2 through _ddx, choosing LoadCached when cached is True.
    ''' </summary>
    Public Sub loadStatus2(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim tmp As MelreDorContext = _ddx
        If tmp Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadStatus2")
        End If
        If _statusno2 Is Nothing Then
            _Status2 = Nothing
            Exit Sub
        End If
        ' An entity cached for a different key is replaced rather than reused.
        If _Status2 IsNot Nothing Then
            If reload = False Then
                If _Status2 IsNot Nothing AndAlso _Status2.__primarykey = _statusno2 Then Exit Sub
            End If
        End If
        If cached Then
            _Status2 = tmp.LoadCached(Of Global.melredor.Customer.Dbstatus2)(_statusno2)
        Else
            _Status2 = tmp.Load(Of Global.melredor.Customer.Dbstatus2)(_statusno2)
        End If
    End Sub
    ''' <summary>
    ''' Copies ob's __primarykey into _statusno2 and caches ob; notification follows the key
    ''' comparison when ob is not Nothing.
    ''' </summary>
    Public Sub setStatus2(ob As Global.melredor.Customer.Dbstatus2)
        Dim dochanged As Boolean
        If isloadedStatus2() Then
            If (Status2 IsNot ob) Then
                dochanged = True
            Else
                dochanged = False
            End If
        Else
            dochanged = True
        End If
        _Status2 = ob
        If ob Is Nothing Then
            _statusno2 = Nothing
        Else
            If _statusno2 IsNot Nothing AndAlso _statusno2 = ob.__primarykey Then
                dochanged = False
            Else
                _statusno2 = Convert.ToInt32(ob.__primarykey)
                dochanged = True
            End If
        End If
        If dochanged Then PropertyHasChanged("statusno2")
    End Sub
    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    <DataMember()> _
    Public Overridable Property tel() As String
        Get
            Return _tel
        End Get
        Set(ByVal value As String)
            Dim notifyExists As Boolean = False
            ' Longer input is cut to 40 characters, so 45 characters keep the first 40. The cut
            ' alone marks a change, so PropertyHasChanged fires even when the cut text equals
            ' _tel.
            If value IsNot Nothing Then
                If value.Length > 40 Then
                    value = value.Substring(0, 40)
                    notifyExists = True
                End If
            End If
            value = PropertyModify("tel", value)
            If value Is Nothing Then
                If _tel IsNot Nothing Then notifyExists = True
            ElseIf Not value.Equals(_tel) Then
                notifyExists = True
            End If
            If notifyExists Then
                _tel = value
                PropertyHasChanged("tel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' String capped at 50 characters, with the same truncate, compare and notify rules as tel.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property tillnotice() As String
        Get
            Return _tillnotice
        End Get
        Set(ByVal value As String)
            Dim notifyExists As Boolean = False
            If value IsNot Nothing Then
                ' Input of 60 characters keeps its first 50, and the truncation by itself triggers
                ' notification.
                If value.Length > 50 Then
                    value = value.Substring(0, 50)
                    notifyExists = True
                End If
            End If
            value = PropertyModify("tillnotice", value)
            If value Is Nothing Then
                If _tillnotice IsNot Nothing Then notifyExists = True
            ElseIf Not value.Equals(_tillnotice) Then
                notifyExists = True
            End If
            If notifyExists Then
                _tillnotice = value
                PropertyHasChanged("tillnotice")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key to a title row; unlike the other keys it is checked against C_Title in the
    ''' Common namespace.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property titleno() As Nullable(Of Integer)
        Get
            Return _titleno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero is treated as no title and stored as Nothing.
            If value Is Nothing OrElse value = 0 Then value = Nothing
            Dim notifyExists As Boolean = False
            value = PropertyModify("titleno", value)
            If value Is Nothing Then
                If _titleno IsNot Nothing Then
                    notifyExists = True
                End If
            ElseIf Not value.Equals(_titleno) Then
                notifyExists = True
            End If
            If notifyExists Then
                ' When the title id fails this check, the error names C_TITLE and nothing is
                ' changed.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Title)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_TITLE #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Cleared so Title reloads for the new key.
                _Title = Nothing
                _titleno = value
                PropertyHasChanged("titleno")
            End If
        End Set
    End Property


    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
    <Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()>
    Public Overridable ReadOnly Property Title() As Global.melredor.Common.C_Title
        Get
            ' An empty titleno returns Nothing without loading or throwing.
            If Not _titleno IsNot Nothing Then Return Nothing
            If _Title Is Nothing Then
                If __AutoLoad Then
                    loadTitle()
                Else
                    Throw New Exception("Attempted to access Title before calling loadTitle [C_TITLE]")
                End If
            End If
            Return _Title
        End Get
    End Property

    Public ReadOnly Property titleno_NiceID() As String
        Get
            If titleno Is Nothing Then Return Nothing
            Return titleno.ToString()
        End Get
    End Property

    Public Function isloadedTitle() As Boolean
        If _Title Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadTitle()
        _Title = Nothing
    End Sub
    ''' <summary>
    ''' Loads the title through _ddx by _titleno, with reload and cached working as in the other
    ''' load methods.
    ''' </summary>
    Public Sub loadTitle(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim tmp As MelreDorContext = _ddx
        If tmp Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadTitle")
        End If
        If _titleno Is Nothing Then
            _Title = Nothing
            Exit Sub
        End If
        If _Title IsNot Nothing Then
            If reload = False Then
                ' Keeps the cached title only while its __primarykey equals the current key and
                ' reload is False.
                If _Title IsNot Nothing AndAlso _Title.__primarykey = _titleno Then Exit Sub
            End If
        End If
        If cached Then
            ' Loads the C_Title type from DD.Common by the current key.
            _Title = tmp.LoadCached(Of [melredor].DD.Common.C_Title)(_titleno)
        Else
            _Title = tmp.Load(Of [melredor].DD.Common.C_Title)(_titleno)
        End If
    End Sub
    ''' <summary>
    ''' Takes a DD.Common.C_Title and bypasses the titleno setter, so no PropertyModify call or
    ''' existence check runs.
    ''' </summary>
    Public Sub setTitle(ob As [melredor].DD.Common.C_Title)
        Dim dochanged As Boolean
        If isloadedTitle() Then
            If (Title IsNot ob) Then
                dochanged = True
            Else
                dochanged = False
            End If
        Else
            dochanged = True
        End If
        _Title = ob
        If ob Is Nothing Then
            _titleno = Nothing
        Else
            ' ob is cast to DD.Common.C_Title to read __primarykey; an equal key suppresses
            ' notification.
            If _titleno IsNot Nothing AndAlso _titleno = CType(ob, [melredor].DD.Common.C_Title).__primarykey Then
                dochanged = False
            Else
                _titleno = Convert.ToInt32(CType(ob, [melredor].DD.Common.C_Title).__primarykey)
                dochanged = True
            End If
        End If
        If dochanged Then PropertyHasChanged("titleno")
    End Sub
    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    <DataMember()> _
    Public Overridable Property username() As String
        Get
            Return _username
        End Get
        Set(ByVal value As String)
            Dim notifyExists As Boolean = False
            If value IsNot Nothing Then
                ' A 300-character name keeps its first 255 characters and always notifies, even if
                ' that prefix equals _username.
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    notifyExists = True
                End If
            End If
            value = PropertyModify("username", value)
            If value Is Nothing Then
                If _username IsNot Nothing Then notifyExists = True
            ElseIf Not value.Equals(_username) Then
                notifyExists = True
            End If
            If notifyExists Then
                _username = value
                PropertyHasChanged("username")
            End If
        End Set
    End Property


End Class

End Namespace
