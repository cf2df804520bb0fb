' Maps one row of the CR_JOURNAL_DETAIL table onto an object keyed by crjrnldetailno, holding
' debit, credit, VAT amount, date and text columns plus four links: to a Cr_Journal, a Glaccount,
' a Crmaster and a C_Vattable. Rows arrive through _FromSQLReader or _FromDictionary, which write
' the backing fields directly, and leave through _ToDictionary. Edits made through the public
' setters instead pass PropertyModify, length or range limits and foreign-key checks, and are
' reported through PropertyHasChanged. Each link keeps a nullable key next to a cached object;
' changing the key empties the cache, and the object is then filled by the matching load method,
' by getter auto-load, or by the matching set method, which keeps key and object in step. Every
' load needs the MelreDorContext held in _ddx.
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports melredor.GL
Imports melredor.Common

Namespace DD.Supplier

''' <summary>
''' Data contract serialization covers only the members marked DataMember, which are the column
''' properties; the cached linked objects carry IgnoreDataMember and JsonIgnore, so neither
''' serializer walks into related records.
''' </summary>
<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Cr_Journal_Detail
    Inherits DDbase

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "CR_JOURNAL_DETAIL"
        End Get
    End Property

    ''' <summary>
    ''' The generic key is routed through the crjrnldetailno setter, so setting it passes
    ''' PropertyModify and raises a change notification like any other edit; the Object value is
    ''' converted to Integer on assignment.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return crjrnldetailno
        End Get
        Set(value As Object)
            crjrnldetailno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' This column name is also the key that _FromDictionary, _ToDictionary and
            ' _FromSQLReader use for the primary key.
            Return "crjrnldetailno"
        End Get
    End Property


    ' -------------- COLUMNS ------------------

    Public ReadOnly Property crjrnldetailno_NiceID() As String
        Get
            ' A new, unsaved row still holds the Integer default of 0, so this gives "0" rather
            ' than Nothing.
            Return crjrnldetailno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Non-nullable, so a row read with a NULL key by _FromSQLReader or _FromDictionary ends up
    ''' holding 0.
    ''' </summary>
    Private _crjrnldetailno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property crjrnldetailno() As Integer
        Get
            Return _crjrnldetailno
        End Get
        Set(value As Integer)
            Dim prop As String = "crjrnldetailno"
            Dim haschanged As Boolean = False

            ' PropertyModify may replace the incoming value, and the comparison below uses the
            ' replaced value, not the caller's original.
            value = PropertyModify(prop, value)

            ' Assigning the value the property already holds stores nothing and raises no
            ' notification.
            If _crjrnldetailno <> value Then
                haschanged = True
            End If
            If haschanged Then
                _crjrnldetailno = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    Private _credit As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set(value As Decimal)
            Dim prop As String = "credit"
            Dim haschanged As Boolean = False

            ' Clamps to the bounds given by MaxValuePrecisionScale(12, 2) and
            ' MinValuePrecisionScale(12, 2) unless the context is loading; with no context at all
            ' the clamp still applies. For example, an assignment above the upper bound outside a
            ' load is stored as the upper bound itself, and the later comparison runs against that
            ' clamped value.
            If value > MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            If value < MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)

            value = PropertyModify(prop, value)

            If _credit <> value Then
                haschanged = True
            End If
            If haschanged Then
                _credit = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the Cr_Journal key; Nothing means the row has no journal link, and the Crjrnl cache
    ''' below is valid only for this key.
    ''' </summary>
    Private _crjrnlno As Integer?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property crjrnlno() As Integer?
        Get
            Return _crjrnlno
        End Get
        Set(value As Integer?)
            Dim prop As String = "crjrnlno"
            Dim haschanged As Boolean = False
            ' A zero key is treated as no link. For Integer?, Nothing = 0 gives Nothing, which If
            ' treats as False, so only a real 0 is converted: assigning 0 while the key is 5
            ' stores Nothing and raises a change.
            If (value = 0) Then value = Nothing

            value = PropertyModify(prop, value)

            ' A value without HasValue counts as a change only when a key is currently set;
            ' otherwise Equals compares against the stored nullable.
            If value Is Nothing OrElse Not value.HasValue Then
                If _crjrnlno IsNot Nothing AndAlso _crjrnlno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_crjrnlno) Then
                haschanged = True
            End If
            ' The existence check runs before anything is stored, so a missing journal throws
            ' DatabaseNotFoundException and leaves the key, the cache and the notification
            ' untouched. It is skipped with no context, while loading, when __checkForeignExists
            ' is off, and when the link is being cleared.
            If haschanged Then
                'Make sure foreignkey exists
                If _ddx IsNot Nothing AndAlso value.HasValue = True AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Supplier.Cr_Journal)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("CR_JOURNAL #{0} Does Not Exist In Database [Cr_Journal_Detail]", value))
                End If
                ' Drops the cached journal so the Crjrnl getter cannot hand back the object of the
                ' previous key.
                _Crjrnl = Nothing
                _crjrnlno = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache for the linked journal; it is filled only by loadCrjrnl or setCrjrnl and emptied by
    ''' the key setter and unloadCrjrnl.
    ''' </summary>
    Private _Crjrnl As melredor.Supplier.Cr_Journal = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <JsonIgnore()> _
    <Browsable(True)> _
    Public Overridable ReadOnly Property Crjrnl() As melredor.Supplier.Cr_Journal
        Get
            ' With no key the getter returns Nothing without touching the context. With a key and
            ' an empty cache it either auto-loads or throws, so callers that turn __AutoLoad off
            ' must call loadCrjrnl first.
            If Not _crjrnlno.HasValue Then
                Return Nothing
            Else
                If _Crjrnl Is Nothing Then
                    ' loadCrjrnl returns quietly when _ddx is missing and auto-load is on, so this
                    ' getter can still return Nothing even though crjrnlno has a value.
                    If __AutoLoad = True Then
                        loadCrjrnl()
                    Else
                        Throw New Exception("Attempted to access Crjrnl before calling loadCrjrnl [CR_JOURNAL]")
                    End If
                End If
                Return _Crjrnl
            End If
        End Get
    End Property

    Public ReadOnly Property crjrnlno_NiceID() As String
        Get
            ' Reads through the public property, so a missing link gives Nothing rather than an
            ' empty string.
            If Not crjrnlno.HasValue Then Return Nothing

            Return crjrnlno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether something is cached; it does not check that the cached journal matches
    ''' the current key.
    ''' </summary>
    Public Function isloadedCrjrnl() As Boolean
        If _Crjrnl Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Clears the object but keeps crjrnlno, so the next Crjrnl access reloads it or throws,
    ''' depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadCrjrnl()
        _Crjrnl = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fetch even when the cached journal matches the key; cached makes the fetch
    ''' go through LoadCached instead of Load.
    ''' </summary>
    Public Sub loadCrjrnl(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        ' With no context, auto-load mode gives up silently, leaving the cache as it was, while
        ' explicit mode throws so the caller learns the load never happened.
        If ddx Is Nothing Then
            If __AutoLoad = True Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadCrjrnl")
            End If
        End If


        ' With no key the cache is emptied; when the cached journal's primary key already equals
        ' crjrnlno and no reload is requested, the middle branch deliberately does nothing.
        If Not _crjrnlno.HasValue Then
            _Crjrnl = Nothing
        ElseIf Not _Crjrnl Is Nothing AndAlso Not reload AndAlso _Crjrnl IsNot Nothing AndAlso _Crjrnl.__primarykey = _crjrnlno Then   'Already loaded 
        Else
            Dim ob As melredor.Supplier.Cr_Journal

            If cached Then
                ob = ddx.LoadCached(Of melredor.Supplier.Cr_Journal)(_crjrnlno)
            Else
                ob = ddx.Load(Of melredor.Supplier.Cr_Journal)(_crjrnlno)
            End If

            ' Whatever the context returns is stored as is, including Nothing.
            _Crjrnl = ob
        End If
    End Sub
    ''' <summary>
    ''' Sets key and object together without going through the crjrnlno setter, so no foreign-key
    ''' check or PropertyModify runs; a change is reported under the key column name.
    ''' </summary>
    Public Sub setCrjrnl(ob As melredor.Supplier.Cr_Journal)
        Dim haschanged As Boolean
        If isloadedCrjrnl() Then
            ' The getter is safe here: the cache is known to be filled, so Crjrnl returns it
            ' without loading.
            If Not (Crjrnl Is ob) Then haschanged = True
        Else
            haschanged = True
        End If
        _Crjrnl = ob
        ' Trace: with nothing cached, passing Nothing still reports a change; passing a different
        ' instance that has the same primary key as crjrnlno stores the instance but reports no
        ' change; any other journal copies its primary key into crjrnlno and reports a change.
        If ob Is Nothing Then
            _crjrnlno = Nothing
        ElseIf _crjrnlno IsNot Nothing AndAlso _crjrnlno.HasValue = True AndAlso _crjrnlno = DirectCast(ob, Cr_Journal).__primarykey Then
            haschanged = False
        Else
            _crjrnlno = Convert.ToInt32(ob.__primarykey)
            haschanged = True
        End If

        If haschanged Then PropertyHasChanged("crjrnlno")
    End Sub

    ''' <summary>
    ''' Same clamping, modify and notify steps as credit, with the same (12, 2) bounds.
    ''' </summary>
    Private _debit As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set(value As Decimal)
            Dim prop As String = "debit"
            Dim haschanged As Boolean = False

            If value > MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            If value < MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)

            value = PropertyModify(prop, value)

            If _debit <> value Then
                haschanged = True
            End If
            If haschanged Then
                _debit = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column limited to 60 characters by the setter; reads from the database are not cut.
    ''' </summary>
    Private _description As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim prop As String = "description"
            Dim haschanged As Boolean = False

            ' Truncation marks the property changed before comparing, so assigning 61 characters
            ' whose first 60 equal the stored text still raises a notification even though the
            ' stored value ends up the same.
            If value IsNot Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                haschanged = True
            End If

            value = PropertyModify(prop, value)

            If value Is Nothing Then
                If _description IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_description) Then
                haschanged = True
            End If
            If haschanged Then
                _description = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the Glaccount key and follows the same zero-to-Nothing, existence-check and
    ''' cache-clearing steps as crjrnlno.
    ''' </summary>
    Private _glaccno As Integer?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property glaccno() As Integer?
        Get
            Return _glaccno
        End Get
        Set(value As Integer?)
            Dim prop As String = "glaccno"
            Dim haschanged As Boolean = False
            If (value = 0) Then value = Nothing

            value = PropertyModify(prop, value)

            If value Is Nothing OrElse Not value.HasValue Then
                If _glaccno IsNot Nothing AndAlso _glaccno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_glaccno) Then
                haschanged = True
            End If
            ' Checks the Glaccount before storing, so a bad key throws and leaves the row and the
            ' Glacc cache unchanged.
            If haschanged Then
                'Make sure foreignkey exists
                If _ddx IsNot Nothing AndAlso value.HasValue = True AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Glaccount)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Cr_Journal_Detail]", value))
                End If
                _Glacc = Nothing
                _glaccno = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache for the linked Glaccount, valid only while it matches glaccno.
    ''' </summary>
    Private _Glacc As Glaccount = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <JsonIgnore()> _
    <Browsable(True)> _
    Public Overridable ReadOnly Property Glacc() As Glaccount
        Get
            ' Returns Nothing for no key, auto-loads when allowed, and otherwise throws until
            ' loadGlacc has been called.
            If Not _glaccno.HasValue Then
                Return Nothing
            Else
                If _Glacc Is Nothing Then
                    If __AutoLoad = True Then
                        loadGlacc()
                    Else
                        Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
                    End If
                End If
                Return _Glacc
            End If
        End Get
    End Property

    Public ReadOnly Property glaccno_NiceID() As String
        Get
            If Not glaccno.HasValue Then Return Nothing

            Return glaccno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True whenever an account is cached, even if it no longer matches glaccno.
    ''' </summary>
    Public Function isloadedGlacc() As Boolean
        If _Glacc Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadGlacc()
        _Glacc = Nothing
    End Sub
    ''' <summary>
    ''' Same branches as loadCrjrnl: no context exits or throws, no key empties the cache, a
    ''' matching cached key is kept unless reload is set.
    ''' </summary>
    Public Sub loadGlacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad = True Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadGlacc")
            End If
        End If


        If Not _glaccno.HasValue Then
            _Glacc = Nothing
        ElseIf Not _Glacc Is Nothing AndAlso Not reload AndAlso _Glacc IsNot Nothing AndAlso _Glacc.__primarykey = _glaccno Then   'Already loaded 
        Else
            Dim ob As Glaccount

            If cached Then
                ob = ddx.LoadCached(Of Glaccount)(_glaccno)
            Else
                ob = ddx.Load(Of Glaccount)(_glaccno)
            End If

            _Glacc = ob
        End If
    End Sub
    ''' <summary>
    ''' Keeps glaccno and the cached account in step and reports a change under "glaccno" only when
    ''' the key or the cached instance actually differs.
    ''' </summary>
    Public Sub setGlacc(ob As Glaccount)
        Dim haschanged As Boolean
        If isloadedGlacc() Then
            If Not (Glacc Is ob) Then haschanged = True
        Else
            haschanged = True
        End If
        _Glacc = ob
        If ob Is Nothing Then
            _glaccno = Nothing
        ElseIf _glaccno IsNot Nothing AndAlso _glaccno.HasValue = True AndAlso _glaccno = ob.__primarykey Then
            haschanged = False
        Else
            _glaccno = Convert.ToInt32(ob.__primarykey)
            haschanged = True
        End If

        If haschanged Then PropertyHasChanged("glaccno")
    End Sub

    ''' <summary>
    ''' Limited to 60 characters by the setter, with the same truncate-then-compare behavior as
    ''' description.
    ''' </summary>
    Private _note As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property note() As String
        Get
            Return _note
        End Get
        Set(value As String)
            Dim prop As String = "note"
            Dim haschanged As Boolean = False

            If value IsNot Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                haschanged = True
            End If

            value = PropertyModify(prop, value)

            If value Is Nothing Then
                If _note IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_note) Then
                haschanged = True
            End If
            If haschanged Then
                _note = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Limited to 40 characters; for example, a 45-character reference is stored as its first 40
    ''' characters.
    ''' </summary>
    Private _reference As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(value As String)
            Dim prop As String = "reference"
            Dim haschanged As Boolean = False

            If value IsNot Nothing AndAlso value.Length > 40 Then
                value = value.Substring(0, 40)
                haschanged = True
            End If

            value = PropertyModify(prop, value)

            If value Is Nothing Then
                If _reference IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_reference) Then
                haschanged = True
            End If
            If haschanged Then
                _reference = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the Crmaster key and follows the same zero-to-Nothing, existence-check and
    ''' cache-clearing steps as the other link keys.
    ''' </summary>
    Private _supplierno As Integer?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property supplierno() As Integer?
        Get
            Return _supplierno
        End Get
        Set(value As Integer?)
            Dim prop As String = "supplierno"
            Dim haschanged As Boolean = False
            If (value = 0) Then value = Nothing

            value = PropertyModify(prop, value)

            If value Is Nothing OrElse Not value.HasValue Then
                If _supplierno IsNot Nothing AndAlso _supplierno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_supplierno) Then
                haschanged = True
            End If
            If haschanged Then
                'Make sure foreignkey exists
                If _ddx IsNot Nothing AndAlso value.HasValue = True AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Supplier.Crmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Cr_Journal_Detail]", value))
                End If
                _Supplier = Nothing
                _supplierno = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache for the linked Crmaster; the key setter empties it whenever supplierno changes.
    ''' </summary>
    Private _Supplier As melredor.Supplier.Crmaster = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <JsonIgnore()> _
    <Browsable(True)> _
    Public Overridable ReadOnly Property Supplier() As melredor.Supplier.Crmaster
        Get
            ' Returns Nothing for no key, auto-loads when allowed, and otherwise throws until
            ' loadSupplier has been called.
            If Not _supplierno.HasValue Then
                Return Nothing
            Else
                If _Supplier Is Nothing Then
                    If __AutoLoad = True Then
                        loadSupplier()
                    Else
                        Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                    End If
                End If
                Return _Supplier
            End If
        End Get
    End Property

    Public ReadOnly Property supplierno_NiceID() As String
        Get
            If Not supplierno.HasValue Then Return Nothing

            Return supplierno.ToString
        End Get
    End Property
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the Crmaster for supplierno through Load or LoadCached, skipping the fetch when the
    ''' cached one already has that key and reload is off.
    ''' </summary>
    Public Sub loadSupplier(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad = True Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadSupplier")
            End If
        End If


        If Not _supplierno.HasValue Then
            _Supplier = Nothing
        ElseIf Not _Supplier Is Nothing AndAlso Not reload AndAlso _Supplier IsNot Nothing AndAlso _Supplier.__primarykey = _supplierno Then   'Already loaded 
        Else
            Dim ob As melredor.Supplier.Crmaster

            If cached Then
                ob = ddx.LoadCached(Of melredor.Supplier.Crmaster)(_supplierno)
            Else
                ob = ddx.Load(Of melredor.Supplier.Crmaster)(_supplierno)
            End If

            _Supplier = ob
        End If
    End Sub
    ''' <summary>
    ''' Keeps supplierno and the cached supplier in step without an existence check and reports a
    ''' change under "supplierno".
    ''' </summary>
    Public Sub setSupplier(ob As melredor.Supplier.Crmaster)
        Dim haschanged As Boolean
        If isloadedSupplier() Then
            If Not (Supplier Is ob) Then haschanged = True
        Else
            haschanged = True
        End If
        _Supplier = ob
        If ob Is Nothing Then
            _supplierno = Nothing
        ElseIf _supplierno IsNot Nothing AndAlso _supplierno.HasValue = True AndAlso _supplierno = ob.__primarykey Then
            haschanged = False
        Else
            _supplierno = Convert.ToInt32(ob.__primarykey)
            haschanged = True
        End If

        If haschanged Then PropertyHasChanged("supplierno")
    End Sub

    ''' <summary>
    ''' Unlike the link keys, there is no zero or range handling; assigning Nothing clears the date
    ''' and counts as a change only when a date was set.
    ''' </summary>
    Private _transdate As Date?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property transdate() As Date?
        Get
            Return _transdate
        End Get
        Set(value As Date?)
            Dim prop As String = "transdate"
            Dim haschanged As Boolean = False

            value = PropertyModify(prop, value)

            If value Is Nothing OrElse Not value.HasValue Then
                If _transdate IsNot Nothing AndAlso _transdate.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_transdate) Then
                haschanged = True
            End If
            If haschanged Then
                _transdate = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clamped to the narrower (11, 2) bounds rather than the (12, 2) used for debit and credit,
    ''' and likewise skipped while the context is loading.
    ''' </summary>
    Private _vatamount As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatamount() As Decimal
        Get
            Return _vatamount
        End Get
        Set(value As Decimal)
            Dim prop As String = "vatamount"
            Dim haschanged As Boolean = False

            If value > MaxValuePrecisionScale(11, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(11, 2)
            If value < MinValuePrecisionScale(11, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(11, 2)

            value = PropertyModify(prop, value)

            If _vatamount <> value Then
                haschanged = True
            End If
            If haschanged Then
                _vatamount = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backed by the column named "vattype" in the dictionaries and reader, not "vattypeno";
    ''' otherwise it follows the same link-key steps as crjrnlno.
    ''' </summary>
    Private _vattypeno As Integer?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vattypeno() As Integer?
        Get
            Return _vattypeno
        End Get
        Set(value As Integer?)
            Dim prop As String = "vattypeno"
            Dim haschanged As Boolean = False
            If (value = 0) Then value = Nothing

            value = PropertyModify(prop, value)

            If value Is Nothing OrElse Not value.HasValue Then
                If _vattypeno IsNot Nothing AndAlso _vattypeno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_vattypeno) Then
                haschanged = True
            End If
            ' Checks the C_Vattable before storing, so a missing VAT type throws and leaves the
            ' key and the Vattype cache unchanged.
            If haschanged Then
                'Make sure foreignkey exists
                If _ddx IsNot Nothing AndAlso value.HasValue = True AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Vattable)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Cr_Journal_Detail]", value))
                End If
                _Vattype = Nothing
                _vattypeno = value
                PropertyHasChanged(prop)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache for the linked C_Vattable, emptied whenever vattypeno changes through its setter.
    ''' </summary>
    Private _Vattype As C_Vattable = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Browsable(True)> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Vattype() As C_Vattable
        Get
            If Not _vattypeno.HasValue Then
                Return Nothing
            Else
                If _Vattype Is Nothing Then
                    If __AutoLoad = True Then
                        loadVattype()
                    Else
                        Throw New Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
                    End If
                End If
                Return _Vattype
            End If
        End Get
    End Property

    Public ReadOnly Property vattypeno_NiceID() As String
        Get
            If Not vattypeno.HasValue Then Return Nothing

            Return vattypeno.ToString
        End Get
    End Property
    Public Function isloadedVattype() As Boolean
        If _Vattype Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadVattype()
        _Vattype = Nothing
    End Sub
    ''' <summary>
    ''' Same branches as the other load methods, fetching the C_Vattable for vattypeno.
    ''' </summary>
    Public Sub loadVattype(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad = True Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadVattype")
            End If
        End If


        If Not _vattypeno.HasValue Then
            _Vattype = Nothing
        ElseIf Not _Vattype Is Nothing AndAlso Not reload AndAlso _Vattype IsNot Nothing AndAlso _Vattype.__primarykey = _vattypeno Then   'Already loaded 
        Else
            Dim ob As C_Vattable

            If cached Then
                ob = ddx.LoadCached(Of C_Vattable)(_vattypeno)
            Else
                ob = ddx.Load(Of C_Vattable)(_vattypeno)
            End If

            _Vattype = ob
        End If
    End Sub
    ''' <summary>
    ''' Keeps vattypeno and the cached VAT type in step; an instance carrying the same primary key
    ''' as the stored key reports no change.
    ''' </summary>
    Public Sub setVattype(ob As C_Vattable)
        Dim haschanged As Boolean
        If isloadedVattype() Then
            If Not (Vattype Is ob) Then haschanged = True
        Else
            haschanged = True
        End If
        _Vattype = ob
        If ob Is Nothing Then
            _vattypeno = Nothing
        ElseIf _vattypeno IsNot Nothing AndAlso _vattypeno.HasValue = True AndAlso _vattypeno = ob.__primarykey Then
            haschanged = False
        Else
            _vattypeno = Convert.ToInt32(ob.__primarykey)
            haschanged = True
        End If

        If haschanged Then PropertyHasChanged("vattypeno")
    End Sub

    ''' <summary>
    ''' Builds the name-to-type map handed to SanitizeDictionary. The capacity of 12 is only an
    ''' initial size; the map grows to hold all entries.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As Dictionary(Of String, Type)

        fields = New Dictionary(Of String, Type)(12)

        fields("crjrnldetailno") = GetType(Integer)
        fields("credit") = GetType(Decimal)
        fields("crjrnlno") = GetType(Integer?)
        ' The link object names are listed with the key's Integer? type alongside the key columns
        ' themselves.
        fields("Crjrnl") = GetType(Integer?)
        fields("debit") = GetType(Decimal)
        fields("description") = GetType(String)
        fields("glaccno") = GetType(Integer?)
        fields("Glacc") = GetType(Integer?)
        fields("note") = GetType(String)
        fields("reference") = GetType(String)
        fields("supplierno") = GetType(Integer?)
        fields("Supplier") = GetType(Integer?)
        fields("transdate") = GetType(Date?)
        fields("vatamount") = GetType(Decimal)
        ' Dictionary keys are case-sensitive by default, so "vattype" (the column name used by the
        ' dictionaries and reader) and "Vattype" (the link name) are separate entries.
        fields("vattype") = GetType(Integer?)
        fields("Vattype") = GetType(Integer?)
        Return fields
    End Function
    ''' <summary>
    ''' Cleans an incoming dictionary against _Fields; _FromDictionary calls it only when its
    ''' sanitize argument is True.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes straight into the backing fields, so no truncation, clamping, PropertyModify,
    ''' existence check or change notification happens, and the cached linked objects are not
    ''' emptied. Keys missing from dict leave their fields untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize = True Then dict = _SanitizeDictionary(dict)
        Dim val As Object = Nothing
        If dict.TryGetValue("crjrnldetailno", val) Then
            If val Is DBNull.Value Then
                ' DBNull sets a field to Nothing, which for a non-nullable Integer or Decimal
                ' field means 0 rather than an absent value.
                _crjrnldetailno = Nothing
            Else
                ' The boxed value is converted to the field's type on assignment, so an
                ' incompatible value throws here.
                _crjrnldetailno = val
            End If
        End If

        If dict.TryGetValue("credit", val) Then
            If val Is DBNull.Value Then
                _credit = Nothing
            Else
                _credit = val
            End If
        End If

        If dict.TryGetValue("crjrnlno", val) Then
            If val Is DBNull.Value Then
                _crjrnlno = Nothing
            Else
                _crjrnlno = val
            End If
        End If

        If dict.TryGetValue("debit", val) Then
            If val Is DBNull.Value Then
                _debit = Nothing
            Else
                _debit = val
            End If
        End If

        If dict.TryGetValue("description", val) Then
            If val Is DBNull.Value Then
                _description = Nothing
            Else
                _description = val
            End If
        End If

        If dict.TryGetValue("glaccno", val) Then
            If val Is DBNull.Value Then
                _glaccno = Nothing
            Else
                _glaccno = val
            End If
        End If

        If dict.TryGetValue("note", val) Then
            If val Is DBNull.Value Then
                _note = Nothing
            Else
                _note = val
            End If
        End If

        If dict.TryGetValue("reference", val) Then
            If val Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = val
            End If
        End If

        If dict.TryGetValue("supplierno", val) Then
            If val Is DBNull.Value Then
                _supplierno = Nothing
            Else
                _supplierno = val
            End If
        End If

        If dict.TryGetValue("transdate", val) Then
            If val Is DBNull.Value Then
                _transdate = Nothing
            Else
                _transdate = val
            End If
        End If

        If dict.TryGetValue("vatamount", val) Then
            If val Is DBNull.Value Then
                _vatamount = Nothing
            Else
                _vatamount = val
            End If
        End If

        ' Reads the "vattype" key into vattypeno, matching the key written by _ToDictionary.
        If dict.TryGetValue("vattype", val) Then
            If val Is DBNull.Value Then
                _vattypeno = Nothing
            Else
                _vattypeno = val
            End If
        End If

    End Sub

    ''' <summary>
    ''' Emits the twelve column values under the same keys _FromDictionary reads, so a dictionary
    ''' produced here can be read back; the cached linked objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As Dictionary(Of String, Object)
        dict = New Dictionary(Of String, Object)(12)

        dict("crjrnldetailno") = _crjrnldetailno
        dict("credit") = _credit
        dict("crjrnlno") = _crjrnlno
        dict("debit") = _debit
        dict("description") = _description
        dict("glaccno") = _glaccno
        dict("note") = _note
        dict("reference") = _reference
        dict("supplierno") = _supplierno
        dict("transdate") = _transdate
        dict("vatamount") = _vatamount
        ' Written under "vattype", the column name, not under the property name vattypeno.
        dict("vattype") = _vattypeno
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals; a column missing from it leaves its field as it
    ''' was, which allows partial selects. Values go straight into the backing fields without
    ''' notifications or existence checks.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' Nothing for an Integer is 0; the value is overwritten by each successful TryGetValue
        ' before it is used.
        Dim idx As Integer = Nothing
        If colidx.TryGetValue("crjrnldetailno", idx) Then
            If reader.IsDBNull(idx) Then
                _crjrnldetailno = Nothing
            Else
                _crjrnldetailno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("credit", idx) Then
            If reader.IsDBNull(idx) Then
                _credit = Nothing
            Else
                ' Values above the (12, 2) upper bound are cut down to it on read, independent of
                ' the loading flag that the setter honors.
                _credit = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("crjrnlno", idx) Then
            If reader.IsDBNull(idx) Then
                _crjrnlno = Nothing
            Else
                _crjrnlno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("debit", idx) Then
            If reader.IsDBNull(idx) Then
                _debit = Nothing
            Else
                _debit = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("glaccno", idx) Then
            If reader.IsDBNull(idx) Then
                _glaccno = Nothing
            Else
                _glaccno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                _note = Nothing
            Else
                _note = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("reference", idx) Then
            If reader.IsDBNull(idx) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("supplierno", idx) Then
            If reader.IsDBNull(idx) Then
                _supplierno = Nothing
            Else
                _supplierno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("transdate", idx) Then
            If reader.IsDBNull(idx) Then
                _transdate = Nothing
            Else
                _transdate = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("vatamount", idx) Then
            If reader.IsDBNull(idx) Then
                _vatamount = Nothing
            Else
                ' VAT amounts are capped at the narrower (11, 2) upper bound, matching the
                ' vatamount setter.
                _vatamount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(11, 2))
            End If
        End If

        ' The reader column is "vattype", the same name the dictionary methods use, and it fills
        ' vattypeno.
        If colidx.TryGetValue("vattype", idx) Then
            If reader.IsDBNull(idx) Then
                _vattypeno = Nothing
            Else
                _vattypeno = reader.GetInt32(idx)
            End If
        End If

    End Sub

End Class
End Namespace
