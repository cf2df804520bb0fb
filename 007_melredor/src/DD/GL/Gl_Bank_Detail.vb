' Represents one GL_BANK_DETAIL row as a change-tracked DDbase record with a primary key, four
' amounts, two texts and ten links to other tables. For each link, the key setter maps 0 to
' Nothing, can check the key through the data context, and drops the cached related object. The
' navigation getter then refills that cache through the matching load method, and the set method
' writes object and key together. Because _FromDictionary and _FromSQLReader change keys without
' dropping caches, each load method also reloads when the held object's key differs from the
' current key. _Fields, _ToDictionary and both loaders share one set of lower-case names, with
' "vattype" standing for the vattypeno field.
Imports System.Runtime.Serialization
Imports melredor.GL

Namespace DD.GL

    ''' <summary>
    ''' Record for one GL_BANK_DETAIL row. Each link is held twice: as a nullable Int32 key that is
    ''' serialized, and as a cached object that is not serialized and is loaded on demand. Scalar
    ''' setters clamp or truncate input and report changes through PropertyHasChanged. The
    ''' dictionary and reader loaders write fields directly and skip every setter rule.
    ''' </summary>
    <Serializable()>
    <DataContract()>
    Public Class Gl_Bank_Detail
        Inherits DDbase

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                ' This is an Overrides member, so code that holds the record typed as DDbase still
                ' gets this table name.
                Return "GL_BANK_DETAIL"
            End Get
        End Property

        ''' <summary>
        ''' Setting the key goes through the bankdetailno setter, so PropertyModify and the change
        ''' notification apply. The Object is converted to Int32 there, and the conversion throws if
        ''' it cannot be done.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey() As Object
            Get
                ' Returns the Int32 boxed as Object. The load methods in this class compare
                ' related records' keys in the same Object form, through their __primarykey.
                Return bankdetailno
            End Get
            Set(ByVal value As Object)
                ' The implicit conversion from Object to Int32 runs before the setter. Assigning
                ' Nothing therefore gives 0, which the bankdetailno setter stores as a real key.
                bankdetailno = value
            End Set
        End Property
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                ' Matches the "bankdetailno" name used by _Fields, _ToDictionary, _FromDictionary
                ' and _FromSQLReader.
                Return "bankdetailno"
            End Get
        End Property

        ''' <summary>
        ''' Never returns Nothing, because bankdetailno is not nullable.
        ''' </summary>
        ReadOnly Property bankdetailno_NiceID As String
            Get
                ' A record whose key was never assigned shows "0" here, because the field starts
                ' at 0.
                Return bankdetailno.ToString
            End Get
        End Property
        <DataMember()>
        Public Overridable Property bankdetailno() As Int32
            Get
                Return _bankdetailno
            End Get
            Set(ByVal value As Int32)
                ' Unlike the link keys, the primary key keeps 0 and has no existence check.
                Dim propOrig As Boolean = False
                ' The value that is compared and stored is what PropertyModify returns, not what
                ' the caller passed.
                value = PropertyModify("bankdetailno", value)
                ' Reassigning the current key does nothing. For example, with _bankdetailno at 42,
                ' assigning 42 raises no notification.
                If _bankdetailno <> value Then
                    propOrig = True
                End If
                If propOrig = True Then
                    _bankdetailno = value
                    PropertyHasChanged("bankdetailno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' _FromDictionary and _FromSQLReader also write 0 here when the stored key is DBNull.
        ''' </summary>
        Private _bankdetailno As Int32
        <DataMember()>
        Public Overridable Property banktransno() As Nullable(Of Int32)
            Get
                Return _banktransno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                ' A key of 0 is stored as Nothing, so 0 never counts as a link. When value is
                ' Nothing the comparison yields Nothing, which If treats as False, so Nothing
                ' passes through unchanged.
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                ' PropertyModify runs after the 0 mapping, so whatever it returns is stored,
                ' including 0.
                value = PropertyModify("banktransno", value)
                ' Nullable.Equals treats two empty keys as equal, and an empty key as different
                ' from any value. Clearing a key that is already empty does nothing, while going
                ' from 5 to Nothing counts as a change.
                If Nullable.Equals(_banktransno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    ' With no data context, _loading counts as True, so the existence check is
                    ' skipped instead of calling Exists on Nothing. The check is also skipped
                    ' while the context is loading or when __checkForeignExists is off.
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            ' The check runs before any field changes. If it throws, the key and
                            ' the cached object keep their old values.
                            If Not _ddx.Exists(Of melredor.GL.Gl_Bank_Transaction)(value) Then
                                ' The key is formatted into the message, so a failed check for key
                                ' 42 names GL_BANK_TRANSACTION #42.
                                Throw New DatabaseNotFoundException($"GL_BANK_TRANSACTION #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    ' Dropping the cached object makes the next Banktrans access load the record
                    ' for the new key, not return the one for the old key.
                    _Banktrans = Nothing
                    ' The key is written before PropertyHasChanged runs, so handlers see the new
                    ' banktransno and an empty cache.
                    _banktransno = value
                    PropertyHasChanged("banktransno")
                End If
            End Set
        End Property
        Private _banktransno As Nullable(Of Int32)
        ''' <summary>
        ''' Only loadBanktrans and setBanktrans fill this field. The banktransno setter,
        ''' unloadBanktrans, and loadBanktrans with an empty key all clear it.
        ''' </summary>
        Private _Banktrans As melredor.GL.Gl_Bank_Transaction = Nothing
        ''' <summary>
        ''' Kept out of JSON and data-contract output. A copy rebuilt from that output carries only
        ''' banktransno and has to load the transaction again.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        <ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        Public Overridable ReadOnly Property Banktrans As melredor.GL.Gl_Bank_Transaction
            Get
                ' A Nothing key returns Nothing without touching the context or __AutoLoad.
                If _banktransno.HasValue = False Then Return Nothing
                ' Auto-loading calls loadBanktrans with its defaults. It therefore uses Load,
                ' never LoadCached, and never forces a reload.
                If _Banktrans Is Nothing Then
                    ' With __AutoLoad on but no context, loadBanktrans returns quietly. This
                    ' getter then returns Nothing even though banktransno has a value.
                    If __AutoLoad Then
                        loadBanktrans()
                    Else
                        Throw New Exception("Attempted to access Banktrans before calling loadBanktrans [GL_BANK_TRANSACTION]")
                    End If
                End If

                Return _Banktrans
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing, not an empty string, when there is no key.
        ''' </summary>
        ReadOnly Property banktransno_NiceID As String
            Get
                If banktransno.HasValue = False Then Return Nothing
                ' Formats the underlying Int32, so key 7 gives "7".
                Return banktransno.ToString
            End Get
        End Property
        ''' <summary>
        ''' True only while an object is held. A key with nothing loaded yet gives False.
        ''' </summary>
        Public Function isloadedBanktrans() As Boolean
            ' Looks only at the cache field. It never reads _ddx or __AutoLoad and never starts a
            ' load.
            If (_Banktrans Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadBanktrans()
            ' Only the object is dropped and banktransno stays. The next Banktrans access either
            ' loads again or throws, depending on __AutoLoad.
            _Banktrans = Nothing
        End Sub
        ''' <summary>
        ''' Loads the linked transaction only when none is loaded, when reload is True, or when the
        ''' loaded object's key no longer equals banktransno. cached selects LoadCached over Load.
        ''' Without a context it throws, unless __AutoLoad is on, in which case it returns and
        ''' leaves the field unchanged.
        ''' </summary>
        Public Sub loadBanktrans(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context check comes before the key check. With __AutoLoad off and no context,
            ' this throws even when banktransno is Nothing and nothing would be loaded.
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadBanktrans")
                End If
            End If
            ' A Nothing key also clears any loaded object, so isloadedBanktrans becomes False.
            If Me.banktransno.HasValue = False Then
                _Banktrans = Nothing
                Exit Sub
            End If
            ' The key comparison matters after _FromDictionary or _FromSQLReader change
            ' banktransno, because they leave the cached object in place; the banktransno setter
            ' clears it already. Example: the held transaction has key 5 and banktransno is now 7,
            ' so 5 <> 7 and record 7 is loaded even though reload is False.
            If _Banktrans Is Nothing OrElse _
                reload = True OrElse _
                ((_Banktrans.__primarykey <> Me.banktransno)) Then

                ' cached only chooses which context method runs when a load happens. If the held
                ' object matches and reload is False, neither method is called.
                If cached Then
                    _Banktrans = _ddx.LoadCached(Of melredor.GL.Gl_Bank_Transaction)(Me.banktransno)
                Else
                    _Banktrans = _ddx.Load(Of melredor.GL.Gl_Bank_Transaction)(Me.banktransno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Sets the object and the key together, without PropertyModify and without the existence
        ''' check. The banktransno notification is raised when the key changes. It is also always
        ''' raised when ob is Nothing, because that path never compares keys.
        ''' </summary>
        Public Sub setBanktrans(ob As melredor.GL.Gl_Bank_Transaction)
            ' The flag is first set from object identity. When ob is not Nothing, the key
            ' comparison below overrides it, so the identity result decides only when ob is
            ' Nothing.
            Dim _PropertyHasChanged As Boolean
            If isloadedBanktrans() Then
                ' Me.Banktrans goes through the getter. With a key present it returns the held
                ' object. With banktransno empty but an object still held, it returns Nothing, so
                ' passing Nothing then leaves the flag False and raises no notification.
                If Not (Me.Banktrans Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                ' With nothing loaded, the flag starts True. If ob is also Nothing, the
                ' notification fires even when banktransno was already empty.
                _PropertyHasChanged = True
            End If
            _Banktrans = ob

            If ob Is Nothing Then
                ' Clearing writes the field directly, so PropertyModify is not consulted for
                ' Nothing either.
                _banktransno = Nothing
            Else
                ' A different instance with the same key raises no notification, but it still
                ' replaces the loaded instance.
                If _banktransno.HasValue AndAlso _banktransno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    ' CType throws if ob's primary key cannot convert to Int32. By then _Banktrans
                    ' already refers to ob.
                    _banktransno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("banktransno")
            End If
        End Sub

        ''' <summary>
        ''' Same rules as banktransno: 0 becomes Nothing, existence in C_AUDIT_TRAIL is checked
        ''' outside loading, and the cached Existing_Audit object is dropped on change.
        ''' </summary>
        <DataMember()>
        Public Overridable Property existing_auditno() As Nullable(Of Int32)
            Get
                Return _existing_auditno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                ' The zero mapping happens before PropertyModify. Assigning 0 when the key is
                ' already empty therefore compares Nothing with Nothing and raises nothing.
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                value = PropertyModify("existing_auditno", value)
                If Nullable.Equals(_existing_auditno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    ' With no context attached, any key is accepted unchecked, even one with no
                    ' C_AUDIT_TRAIL row. The row is only looked up later, when loadExisting_Audit
                    ' runs with a context.
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            If Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then
                                Throw New DatabaseNotFoundException($"C_AUDIT_TRAIL #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    ' Only _Existing_Audit is dropped. _Match_Audit stays, even when both keys
                    ' held the same number.
                    _Existing_Audit = Nothing
                    _existing_auditno = value
                    PropertyHasChanged("existing_auditno")
                End If
            End Set
        End Property
        Private _existing_auditno As Nullable(Of Int32)
        ''' <summary>
        ''' Only loadExisting_Audit and setExisting_Audit fill this field. Nothing here copies it to
        ''' or from _Match_Audit.
        ''' </summary>
        Private _Existing_Audit As melredor.Common.C_Audit_Trail = Nothing
        ''' <summary>
        ''' Separate cache from Match_Audit, although both refer to C_Audit_Trail. Loading one never
        ''' fills the other.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        <Newtonsoft.Json.JsonIgnore>
        <IgnoreDataMember>
        Public Overridable ReadOnly Property Existing_Audit As melredor.Common.C_Audit_Trail
            Get
                ' An empty key returns before __AutoLoad is read, so this getter does not throw
                ' for an empty key even with auto-loading off.
                If _existing_auditno.HasValue = False Then Return Nothing
                If _Existing_Audit Is Nothing Then
                    If __AutoLoad Then
                        ' Auto-loading uses loadExisting_Audit's defaults, so the audit row comes
                        ' from Load, not LoadCached.
                        loadExisting_Audit()
                    Else
                        Throw New Exception("Attempted to access Existing_Audit before calling loadExisting_Audit [C_AUDIT_TRAIL]")
                    End If
                End If

                Return _Existing_Audit
            End Get
        End Property
        ReadOnly Property existing_auditno_NiceID As String
            Get
                If existing_auditno.HasValue = False Then Return Nothing
                ' Computed from existing_auditno on each call; nothing is cached.
                Return existing_auditno.ToString
            End Get
        End Property
        Public Function isloadedExisting_Audit() As Boolean
            If (_Existing_Audit Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadExisting_Audit()
            ' Leaves existing_auditno and the separate _Match_Audit cache untouched.
            _Existing_Audit = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as loadBanktrans: it reloads when nothing is loaded, when reload is
        ''' True, or when the loaded key differs from existing_auditno.
        ''' </summary>
        Public Sub loadExisting_Audit(Optional reload As Boolean = False, Optional cached As Boolean = False)
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadExisting_Audit")
                End If
            End If
            If Me.existing_auditno.HasValue = False Then
                _Existing_Audit = Nothing
                Exit Sub
            End If
            ' Example: Existing_Audit is loaded for key 3, then _FromSQLReader sets
            ' existing_auditno to 4. Since 3 <> 4, record 4 is loaded even though reload is False.
            If _Existing_Audit Is Nothing OrElse _
                reload = True OrElse _
                ((_Existing_Audit.__primarykey <> Me.existing_auditno)) Then

                If cached Then
                    _Existing_Audit = _ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(Me.existing_auditno)
                Else
                    _Existing_Audit = _ddx.Load(Of melredor.Common.C_Audit_Trail)(Me.existing_auditno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Same rules as setBanktrans: no PropertyModify, no existence check, and a notification
        ''' whenever ob is Nothing.
        ''' </summary>
        Public Sub setExisting_Audit(ob As melredor.Common.C_Audit_Trail)
            Dim _PropertyHasChanged As Boolean
            If isloadedExisting_Audit() Then
                ' Is compares references, not keys. A second instance of the same audit row counts
                ' as different here, before the key check below can reset the flag.
                If Not (Me.Existing_Audit Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                _PropertyHasChanged = True
            End If
            _Existing_Audit = ob

            If ob Is Nothing Then
                _existing_auditno = Nothing
            Else
                If _existing_auditno.HasValue AndAlso _existing_auditno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    ' The key comes straight from ob and bypasses the existing_auditno setter. The
                    ' 0-to-Nothing mapping is skipped, so an ob whose key is 0 stores 0.
                    _existing_auditno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("existing_auditno")
            End If
        End Sub

        ''' <summary>
        ''' Same rules as banktransno, checked against GLDETAIL.
        ''' </summary>
        <DataMember()>
        Public Overridable Property existing_gldetailno() As Nullable(Of Int32)
            Get
                Return _existing_gldetailno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                value = PropertyModify("existing_gldetailno", value)
                ' Example: the key is 10 and PropertyModify returns 10. Nullable.Equals(10, 10) is
                ' True, so the setter ends with no existence check, no cache drop and no
                ' notification.
                If Nullable.Equals(_existing_gldetailno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    ' _ddx._loading is read at the moment of assignment. While the context is
                    ' loading, a key with no GLDETAIL row is accepted.
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            ' Exists receives the Nullable itself. Only keys with a value reach
                            ' this call, because of the HasValue check above.
                            If Not _ddx.Exists(Of melredor.GL.Gldetail)(value) Then
                                Throw New DatabaseNotFoundException($"GLDETAIL #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    ' The cache is dropped only on a real change, so assigning the unchanged key
                    ' keeps the loaded GLDETAIL object.
                    _Existing_Gldetail = Nothing
                    _existing_gldetailno = value
                    PropertyHasChanged("existing_gldetailno")
                End If
            End Set
        End Property
        Private _existing_gldetailno As Nullable(Of Int32)
        Private _Existing_Gldetail As melredor.GL.Gldetail = Nothing
        ''' <summary>
        ''' Throws when __AutoLoad is off and nothing is loaded. With __AutoLoad on and no context,
        ''' it returns Nothing.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        <IgnoreDataMember>
        <ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Existing_Gldetail As melredor.GL.Gldetail
            Get
                If _existing_gldetailno.HasValue = False Then Return Nothing
                If _Existing_Gldetail Is Nothing Then
                    If __AutoLoad Then
                        ' If this load leaves _Existing_Gldetail as Nothing, the getter returns
                        ' Nothing and tries again on the next access.
                        loadExisting_Gldetail()
                    Else
                        Throw New Exception("Attempted to access Existing_Gldetail before calling loadExisting_Gldetail [GLDETAIL]")
                    End If
                End If

                Return _Existing_Gldetail
            End Get
        End Property
        ReadOnly Property existing_gldetailno_NiceID As String
            Get
                If existing_gldetailno.HasValue = False Then Return Nothing
                Return existing_gldetailno.ToString
            End Get
        End Property
        Public Function isloadedExisting_Gldetail() As Boolean
            If (_Existing_Gldetail Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadExisting_Gldetail()
            ' A later load for the same key queries the context again, because nothing of the old
            ' object is kept.
            _Existing_Gldetail = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as loadBanktrans, keyed on existing_gldetailno.
        ''' </summary>
        Public Sub loadExisting_Gldetail(Optional reload As Boolean = False, Optional cached As Boolean = False)
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadExisting_Gldetail")
                End If
            End If
            If Me.existing_gldetailno.HasValue = False Then
                _Existing_Gldetail = Nothing
                Exit Sub
            End If
            ' reload True always calls the context, even when the held object matches, so it
            ' refreshes rather than reuses the held one.
            If _Existing_Gldetail Is Nothing OrElse _
                reload = True OrElse _
                ((_Existing_Gldetail.__primarykey <> Me.existing_gldetailno)) Then

                If cached Then
                    _Existing_Gldetail = _ddx.LoadCached(Of melredor.GL.Gldetail)(Me.existing_gldetailno)
                Else
                    _Existing_Gldetail = _ddx.Load(Of melredor.GL.Gldetail)(Me.existing_gldetailno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Same rules as setBanktrans, applied to existing_gldetailno.
        ''' </summary>
        Public Sub setExisting_Gldetail(ob As melredor.GL.Gldetail)
            Dim _PropertyHasChanged As Boolean
            If isloadedExisting_Gldetail() Then
                ' The identity check decides the flag only when ob is Nothing. For any other ob,
                ' the key comparison below sets the flag again.
                If Not (Me.Existing_Gldetail Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                _PropertyHasChanged = True
            End If
            _Existing_Gldetail = ob

            If ob Is Nothing Then
                _existing_gldetailno = Nothing
            Else
                If _existing_gldetailno.HasValue AndAlso _existing_gldetailno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    ' Example: the key is empty and ob's key is 20. The HasValue test fails, so 20
                    ' is written and the notification fires.
                    _existing_gldetailno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("existing_gldetailno")
            End If
        End Sub

        ''' <summary>
        ''' Same rules as banktransno, checked against DBMASTER.
        ''' </summary>
        <DataMember()>
        Public Overridable Property customerno() As Nullable(Of Int32)
            Get
                Return _customerno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                ' PropertyModify may change the key after the zero mapping. Its result decides the
                ' comparison, the existence check and what is stored.
                value = PropertyModify("customerno", value)
                If Nullable.Equals(_customerno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    ' Both conditions must hold. Outside loading, with __checkForeignExists on, a
                    ' non-empty customer key must exist in DBMASTER before anything is written.
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            If Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
                                Throw New DatabaseNotFoundException($"DBMASTER #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    ' Clearing _Customer here keeps Customer from returning the record for the
                    ' previous customer key.
                    _Customer = Nothing
                    _customerno = value
                    PropertyHasChanged("customerno")
                End If
            End Set
        End Property
        Private _customerno As Nullable(Of Int32)
        Private _Customer As melredor.Customer.Dbmaster = Nothing
        ''' <summary>
        ''' Same lazy-load rules as Banktrans.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Customer As melredor.Customer.Dbmaster
            Get
                If _customerno.HasValue = False Then Return Nothing
                If _Customer Is Nothing Then
                    If __AutoLoad Then
                        loadCustomer()
                    Else
                        ' This plain Exception is raised only when a key exists, nothing is held
                        ' and __AutoLoad is off.
                        Throw New Exception("Attempted to access Customer before calling loadCustomer [DBMASTER]")
                    End If
                End If

                Return _Customer
            End Get
        End Property
        ReadOnly Property customerno_NiceID As String
            Get
                If customerno.HasValue = False Then Return Nothing
                Return customerno.ToString
            End Get
        End Property
        Public Function isloadedCustomer() As Boolean
            If (_Customer Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadCustomer()
            ' customerno is kept. isloadedCustomer turns False while the key still points at the
            ' same DBMASTER row.
            _Customer = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as loadBanktrans, keyed on customerno.
        ''' </summary>
        Public Sub loadCustomer(Optional reload As Boolean = False, Optional cached As Boolean = False)
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadCustomer")
                End If
            End If
            ' The empty-key branch also clears a held Customer. After _FromDictionary empties
            ' customerno, this call brings the cache back in line with the key.
            If Me.customerno.HasValue = False Then
                _Customer = Nothing
                Exit Sub
            End If
            If _Customer Is Nothing OrElse _
                reload = True OrElse _
                ((_Customer.__primarykey <> Me.customerno)) Then

                If cached Then
                    ' LoadCached and Load both receive the Nullable customerno, which has a value
                    ' at this point.
                    _Customer = _ddx.LoadCached(Of melredor.Customer.Dbmaster)(Me.customerno)
                Else
                    _Customer = _ddx.Load(Of melredor.Customer.Dbmaster)(Me.customerno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Same rules as setBanktrans, applied to customerno.
        ''' </summary>
        Public Sub setCustomer(ob As melredor.Customer.Dbmaster)
            Dim _PropertyHasChanged As Boolean
            If isloadedCustomer() Then
                If Not (Me.Customer Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                _PropertyHasChanged = True
            End If
            _Customer = ob

            If ob Is Nothing Then
                _customerno = Nothing
            Else
                ' A late-bound = between the Nullable and the Object key decides equality. For
                ' example, key 8 and an ob whose __primarykey is 8 compare equal.
                If _customerno.HasValue AndAlso _customerno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    ' CType converts the Object key to Int32, so a boxed Long such as 9 is
                    ' accepted and stored as 9.
                    _customerno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("customerno")
            End If
        End Sub

        ''' <summary>
        ''' Same rules as banktransno, checked against CRMASTER.
        ''' </summary>
        <DataMember()>
        Public Overridable Property supplierno() As Nullable(Of Int32)
            Get
                Return _supplierno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                ' Example: supplierno set to 0 becomes Nothing here. If the current key is empty
                ' that is no change; if it is 4, the link is cleared and a notification is raised.
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                value = PropertyModify("supplierno", value)
                If Nullable.Equals(_supplierno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    ' Without a context, _loading counts as True, so the CRMASTER check never
                    ' runs, whatever __checkForeignExists says.
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            If Not _ddx.Exists(Of melredor.Supplier.Crmaster)(value) Then
                                Throw New DatabaseNotFoundException($"CRMASTER #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    ' The cache is dropped for any change, including a change to Nothing, so
                    ' Supplier then returns Nothing through its empty-key check.
                    _Supplier = Nothing
                    _supplierno = value
                    PropertyHasChanged("supplierno")
                End If
            End Set
        End Property
        Private _supplierno As Nullable(Of Int32)
        Private _Supplier As melredor.Supplier.Crmaster = Nothing
        ''' <summary>
        ''' Same lazy-load rules as Banktrans.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Supplier As melredor.Supplier.Crmaster
            Get
                ' The empty-key test reads the field, not the overridable supplierno property, so
                ' an override of supplierno does not affect it.
                If _supplierno.HasValue = False Then Return Nothing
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
        ReadOnly Property supplierno_NiceID As String
            Get
                If supplierno.HasValue = False Then Return Nothing
                Return supplierno.ToString
            End Get
        End Property
        Public Function isloadedSupplier() As Boolean
            If (_Supplier Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadSupplier()
            ' Keeps supplierno and releases only the in-memory Crmaster object.
            _Supplier = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as loadBanktrans, keyed on supplierno.
        ''' </summary>
        Public Sub loadSupplier(Optional reload As Boolean = False, Optional cached As Boolean = False)
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadSupplier")
                End If
            End If
            ' Reads the overridable supplierno property, unlike the Supplier getter, which reads
            ' _supplierno.
            If Me.supplierno.HasValue = False Then
                _Supplier = Nothing
                Exit Sub
            End If
            If _Supplier Is Nothing OrElse _
                reload = True OrElse _
                ((_Supplier.__primarykey <> Me.supplierno)) Then

                ' With cached True the row comes from LoadCached; otherwise it comes from Load.
                If cached Then
                    _Supplier = _ddx.LoadCached(Of melredor.Supplier.Crmaster)(Me.supplierno)
                Else
                    _Supplier = _ddx.Load(Of melredor.Supplier.Crmaster)(Me.supplierno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Same rules as setBanktrans, applied to supplierno.
        ''' </summary>
        Public Sub setSupplier(ob As melredor.Supplier.Crmaster)
            Dim _PropertyHasChanged As Boolean
            If isloadedSupplier() Then
                If Not (Me.Supplier Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                _PropertyHasChanged = True
            End If
            _Supplier = ob

            ' Passing Nothing empties supplierno and the cache in one step, without the CRMASTER
            ' check.
            If ob Is Nothing Then
                _supplierno = Nothing
            Else
                If _supplierno.HasValue AndAlso _supplierno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    _supplierno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("supplierno")
            End If
        End Sub

        ''' <summary>
        ''' Same rules as banktransno, checked against GLACCOUNT.
        ''' </summary>
        <DataMember()>
        Public Overridable Property glaccountno() As Nullable(Of Int32)
            Get
                Return _glaccountno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                ' Any nonzero key reaches PropertyModify unchanged; only 0 is mapped first.
                value = PropertyModify("glaccountno", value)
                If Nullable.Equals(_glaccountno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    ' This If gives True when _ddx is Nothing, so a record with no context can
                    ' take any GLACCOUNT key.
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
                                Throw New DatabaseNotFoundException($"GLACCOUNT #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    ' Nothing is held after this line. Glaccount next returns a freshly loaded
                    ' account or throws, depending on __AutoLoad.
                    _Glaccount = Nothing
                    _glaccountno = value
                    PropertyHasChanged("glaccountno")
                End If
            End Set
        End Property
        Private _glaccountno As Nullable(Of Int32)
        Private _Glaccount As melredor.GL.Glaccount = Nothing
        ''' <summary>
        ''' Same lazy-load rules as Banktrans.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        <Newtonsoft.Json.JsonIgnore>
        <IgnoreDataMember>
        Public Overridable ReadOnly Property Glaccount As melredor.GL.Glaccount
            Get
                If _glaccountno.HasValue = False Then Return Nothing
                If _Glaccount Is Nothing Then
                    If __AutoLoad Then
                        ' With a context, __AutoLoad on and key 15, the first Glaccount access
                        ' loads account 15. Later accesses return that same instance until the
                        ' cache is cleared, because the getter does not compare keys.
                        loadGlaccount()
                    Else
                        Throw New Exception("Attempted to access Glaccount before calling loadGlaccount [GLACCOUNT]")
                    End If
                End If

                Return _Glaccount
            End Get
        End Property
        ReadOnly Property glaccountno_NiceID As String
            Get
                If glaccountno.HasValue = False Then Return Nothing
                Return glaccountno.ToString
            End Get
        End Property
        Public Function isloadedGlaccount() As Boolean
            If (_Glaccount Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadGlaccount()
            _Glaccount = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as loadBanktrans, keyed on glaccountno.
        ''' </summary>
        Public Sub loadGlaccount(Optional reload As Boolean = False, Optional cached As Boolean = False)
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadGlaccount")
                End If
            End If
            If Me.glaccountno.HasValue = False Then
                _Glaccount = Nothing
                Exit Sub
            End If
            ' A held account whose key still matches is reused unless reload is True. Explicit
            ' loadGlaccount calls with a matching account therefore do not call the context again.
            If _Glaccount Is Nothing OrElse _
                reload = True OrElse _
                ((_Glaccount.__primarykey <> Me.glaccountno)) Then

                If cached Then
                    _Glaccount = _ddx.LoadCached(Of melredor.GL.Glaccount)(Me.glaccountno)
                Else
                    _Glaccount = _ddx.Load(Of melredor.GL.Glaccount)(Me.glaccountno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Same rules as setBanktrans, applied to glaccountno.
        ''' </summary>
        Public Sub setGlaccount(ob As melredor.GL.Glaccount)
            Dim _PropertyHasChanged As Boolean
            If isloadedGlaccount() Then
                If Not (Me.Glaccount Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                _PropertyHasChanged = True
            End If
            _Glaccount = ob

            ' Both the key and the cache end up empty. Whether a notification fires depends only
            ' on the identity test above.
            If ob Is Nothing Then
                _glaccountno = Nothing
            Else
                If _glaccountno.HasValue AndAlso _glaccountno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    _glaccountno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("glaccountno")
            End If
        End Sub

        <DataMember()>
        Public Overridable Property amount() As Decimal
            Get
                Return _amount
            End Get
            Set(ByVal value As Decimal)
                Dim propOrig As Boolean = False
                ' Clamps to the range Main gives for precision 12, scale 2. This happens with no
                ' context or outside loading. While _ddx._loading is True, an out-of-range value
                ' is stored unchanged.
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' With OrElse, _ddx._loading is read only when a context exists. With no
                    ' context, the clamp is applied.
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                ' PropertyModify runs after the clamp, and its result is not clamped again.
                value = PropertyModify("amount", value)
                ' Decimal <> compares values, not scale. Changing 1.0 to 1.00 counts as no change,
                ' and the stored 1.0 stays.
                If _amount <> value Then
                    propOrig = True
                End If
                If propOrig = True Then
                    _amount = value
                    PropertyHasChanged("amount")
                End If
            End Set
        End Property
        Private _amount As Decimal

        ''' <summary>
        ''' Same clamping as amount, with precision 12 and scale 2, skipped while loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property debit() As Decimal
            Get
                Return _debit
            End Get
            Set(ByVal value As Decimal)
                Dim propOrig As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' Example: outside loading, any debit above the bound is stored as the bound
                    ' itself. The caller's value is replaced without an error.
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("debit", value)
                If _debit <> value Then
                    propOrig = True
                End If
                If propOrig = True Then
                    _debit = value
                    PropertyHasChanged("debit")
                End If
            End Set
        End Property
        Private _debit As Decimal

        ''' <summary>
        ''' Same clamping as amount, with precision 12 and scale 2, skipped while loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property credit() As Decimal
            Get
                Return _credit
            End Get
            Set(ByVal value As Decimal)
                Dim propOrig As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' Oversized credits can still be stored through this setter while loading, or
                    ' at any time through _FromDictionary, which does not clamp.
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("credit", value)
                If _credit <> value Then
                    propOrig = True
                End If
                If propOrig = True Then
                    _credit = value
                    PropertyHasChanged("credit")
                End If
            End Set
        End Property
        Private _credit As Decimal

        <DataMember()>
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim propOrig As Boolean = False
                ' Text over 255 characters keeps its first 255. For example, 300 characters are
                ' stored as 255 and 45 are dropped. Truncation forces a notification even when the
                ' shortened text equals the current value. PropertyModify sees the shortened text,
                ' and its result is not truncated again.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    ' Length counts UTF-16 code units. The cut falls after 255 code units, which
                    ' can split a surrogate pair.
                    value = value.Substring(0, 255)
                    propOrig = True
                End If
                value = PropertyModify("description", value)
                ' Nothing and a non-Nothing string count as different. Otherwise strings are
                ' compared with Equals, which is ordinal and case-sensitive.
                If value Is Nothing AndAlso _description IsNot Nothing Then
                    propOrig = True
                ElseIf value IsNot Nothing AndAlso value.Equals(_description) = False Then
                    propOrig = True
                End If
                If propOrig = True Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property
        Private _description As String

        <DataMember()>
        Public Overridable Property reference() As String
            Get
                Return _reference
            End Get
            Set(ByVal value As String)
                Dim propOrig As Boolean = False
                ' Same 255-character truncation and forced notification as description.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    propOrig = True
                End If
                value = PropertyModify("reference", value)
                ' Assigning Nothing when reference is already Nothing leaves propOrig False, so no
                ' notification is raised.
                If value Is Nothing AndAlso _reference IsNot Nothing Then
                    propOrig = True
                ElseIf value IsNot Nothing AndAlso value.Equals(_reference) = False Then
                    propOrig = True
                End If
                If propOrig = True Then
                    _reference = value
                    PropertyHasChanged("reference")
                End If
            End Set
        End Property
        Private _reference As String

        ''' <summary>
        ''' Same rules as banktransno, checked against C_AUDIT_TRAIL. It is independent of
        ''' existing_auditno.
        ''' </summary>
        <DataMember()>
        Public Overridable Property match_auditno() As Nullable(Of Int32)
            Get
                Return _match_auditno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                value = PropertyModify("match_auditno", value)
                If Nullable.Equals(_match_auditno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    ' The check runs only when the key actually changes. Reassigning the current
                    ' key does not query C_AUDIT_TRAIL, even if that row no longer exists.
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            If Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then
                                Throw New DatabaseNotFoundException($"C_AUDIT_TRAIL #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    ' Only the match audit cache is cleared; Existing_Audit keeps its object.
                    _Match_Audit = Nothing
                    _match_auditno = value
                    PropertyHasChanged("match_auditno")
                End If
            End Set
        End Property
        Private _match_auditno As Nullable(Of Int32)
        Private _Match_Audit As melredor.Common.C_Audit_Trail = Nothing
        ''' <summary>
        ''' Same lazy-load rules as Banktrans.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Match_Audit As melredor.Common.C_Audit_Trail
            Get
                If _match_auditno.HasValue = False Then Return Nothing
                If _Match_Audit Is Nothing Then
                    If __AutoLoad Then
                        loadMatch_Audit()
                    Else
                        Throw New Exception("Attempted to access Match_Audit before calling loadMatch_Audit [C_AUDIT_TRAIL]")
                    End If
                End If

                ' Returns whatever loadMatch_Audit left in the field. That is Nothing when no
                ' context was attached.
                Return _Match_Audit
            End Get
        End Property
        ReadOnly Property match_auditno_NiceID As String
            Get
                If match_auditno.HasValue = False Then Return Nothing
                Return match_auditno.ToString
            End Get
        End Property
        Public Function isloadedMatch_Audit() As Boolean
            If (_Match_Audit Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadMatch_Audit()
            _Match_Audit = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as loadBanktrans, keyed on match_auditno.
        ''' </summary>
        Public Sub loadMatch_Audit(Optional reload As Boolean = False, Optional cached As Boolean = False)
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadMatch_Audit")
                End If
            End If
            If Me.match_auditno.HasValue = False Then
                _Match_Audit = Nothing
                Exit Sub
            End If
            If _Match_Audit Is Nothing OrElse _
                reload = True OrElse _
                ((_Match_Audit.__primarykey <> Me.match_auditno)) Then

                ' Uses the same C_Audit_Trail type as loadExisting_Audit, but the result goes only
                ' into _Match_Audit.
                If cached Then
                    _Match_Audit = _ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(Me.match_auditno)
                Else
                    _Match_Audit = _ddx.Load(Of melredor.Common.C_Audit_Trail)(Me.match_auditno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Same rules as setBanktrans, applied to match_auditno.
        ''' </summary>
        Public Sub setMatch_Audit(ob As melredor.Common.C_Audit_Trail)
            Dim _PropertyHasChanged As Boolean
            If isloadedMatch_Audit() Then
                If Not (Me.Match_Audit Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                _PropertyHasChanged = True
            End If
            _Match_Audit = ob

            If ob Is Nothing Then
                _match_auditno = Nothing
            Else
                If _match_auditno.HasValue AndAlso _match_auditno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    ' Writes match_auditno only. existing_auditno is unaffected, even if ob is the
                    ' same audit row.
                    _match_auditno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("match_auditno")
            End If
        End Sub

        ''' <summary>
        ''' Same rules as banktransno, checked against C_BRANCHES.
        ''' </summary>
        <DataMember()>
        Public Overridable Property branchno() As Nullable(Of Int32)
            Get
                Return _branchno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                value = PropertyModify("branchno", value)
                If Nullable.Equals(_branchno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    ' Example: the context is not loading, __checkForeignExists is on, and
                    ' branchno is set to 3. Exists(Of C_Branches)(3) runs; if it returns False,
                    ' nothing is written and the exception names C_BRANCHES #3.
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            If Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
                                Throw New DatabaseNotFoundException($"C_BRANCHES #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    ' The held C_Branches object is dropped for every change, including 2 to
                    ' Nothing.
                    _Branch = Nothing
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property
        Private _branchno As Nullable(Of Int32)
        Private _Branch As melredor.Common.C_Branches = Nothing
        ''' <summary>
        ''' Same lazy-load rules as Banktrans.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
            Get
                If _branchno.HasValue = False Then Return Nothing
                ' With __AutoLoad off, reading Branch before loadBranch or setBranch throws, even
                ' though branchno is set.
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
        ReadOnly Property branchno_NiceID As String
            Get
                If branchno.HasValue = False Then Return Nothing
                Return branchno.ToString
            End Get
        End Property
        Public Function isloadedBranch() As Boolean
            If (_Branch Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadBranch()
            ' Releases the branch object only. isloadedBranch then returns False while branchno
            ' keeps its value.
            _Branch = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as loadBanktrans, keyed on branchno.
        ''' </summary>
        Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadBranch")
                End If
            End If
            If Me.branchno.HasValue = False Then
                _Branch = Nothing
                Exit Sub
            End If
            If _Branch Is Nothing OrElse _
                reload = True OrElse _
                ((_Branch.__primarykey <> Me.branchno)) Then

                If cached Then
                    _Branch = _ddx.LoadCached(Of melredor.Common.C_Branches)(Me.branchno)
                Else
                    _Branch = _ddx.Load(Of melredor.Common.C_Branches)(Me.branchno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Same rules as setBanktrans, applied to branchno.
        ''' </summary>
        Public Sub setBranch(ob As melredor.Common.C_Branches)
            Dim _PropertyHasChanged As Boolean
            If isloadedBranch() Then
                If Not (Me.Branch Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                _PropertyHasChanged = True
            End If
            _Branch = ob

            If ob Is Nothing Then
                _branchno = Nothing
            Else
                ' When the key already equals ob's key, the notification is suppressed, even if
                ' nothing was loaded before.
                If _branchno.HasValue AndAlso _branchno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    _branchno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("branchno")
            End If
        End Sub

        ''' <summary>
        ''' Same rules as banktransno, checked against C_PROJECTS.
        ''' </summary>
        <DataMember()>
        Public Overridable Property projectno() As Nullable(Of Int32)
            Get
                Return _projectno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                ' The zero mapping runs first, so an input of 0 reaches PropertyModify as Nothing.
                value = PropertyModify("projectno", value)
                If Nullable.Equals(_projectno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    ' Evaluated only on a real change, so setting projectno to its current value
                    ' does not query C_PROJECTS.
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            If Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then
                                Throw New DatabaseNotFoundException($"C_PROJECTS #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    _Project = Nothing
                    _projectno = value
                    PropertyHasChanged("projectno")
                End If
            End Set
        End Property
        Private _projectno As Nullable(Of Int32)
        Private _Project As melredor.Common.C_Projects = Nothing
        ''' <summary>
        ''' Same lazy-load rules as Banktrans.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        <Newtonsoft.Json.JsonIgnore>
        <IgnoreDataMember>
        Public Overridable ReadOnly Property Project As melredor.Common.C_Projects
            Get
                If _projectno.HasValue = False Then Return Nothing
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
        ReadOnly Property projectno_NiceID As String
            Get
                If projectno.HasValue = False Then Return Nothing
                Return projectno.ToString
            End Get
        End Property
        Public Function isloadedProject() As Boolean
            If (_Project Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadProject()
            _Project = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as loadBanktrans, keyed on projectno.
        ''' </summary>
        Public Sub loadProject(Optional reload As Boolean = False, Optional cached As Boolean = False)
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadProject")
                End If
            End If
            If Me.projectno.HasValue = False Then
                _Project = Nothing
                Exit Sub
            End If
            ' reload True fetches the project again even when the held one matches projectno.
            If _Project Is Nothing OrElse _
                reload = True OrElse _
                ((_Project.__primarykey <> Me.projectno)) Then

                If cached Then
                    _Project = _ddx.LoadCached(Of melredor.Common.C_Projects)(Me.projectno)
                Else
                    _Project = _ddx.Load(Of melredor.Common.C_Projects)(Me.projectno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Same rules as setBanktrans, applied to projectno.
        ''' </summary>
        Public Sub setProject(ob As melredor.Common.C_Projects)
            Dim _PropertyHasChanged As Boolean
            If isloadedProject() Then
                If Not (Me.Project Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                _PropertyHasChanged = True
            End If
            _Project = ob

            If ob Is Nothing Then
                _projectno = Nothing
            Else
                ' The flag turns False only when the key already matches. A record with nothing
                ' loaded that is given a project with its current key raises nothing.
                If _projectno.HasValue AndAlso _projectno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    _projectno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("projectno")
            End If
        End Sub

        <DataMember()>
        Public Overridable Property vatamount() As Decimal
            Get
                Return _vatamount
            End Get
            Set(ByVal value As Decimal)
                Dim propOrig As Boolean = False
                ' vatamount uses precision 11, one digit fewer than amount, debit and credit. The
                ' clamp is still skipped while loading.
                If value > Main.MaxValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(11, 2)
                    End If
                End If
                ' Example: while loading, a value above the precision 11 bound is kept as given.
                ' Outside loading it is replaced by Main.MaxValuePrecisionScale(11, 2) before
                ' PropertyModify sees it.
                value = PropertyModify("vatamount", value)
                If _vatamount <> value Then
                    propOrig = True
                End If
                If propOrig = True Then
                    _vatamount = value
                    PropertyHasChanged("vatamount")
                End If
            End Set
        End Property
        Private _vatamount As Decimal

        ''' <summary>
        ''' Same rules as banktransno, checked against C_VATTABLE. The dictionary and reader key for
        ''' this field is "vattype".
        ''' </summary>
        <DataMember()>
        Public Overridable Property vattypeno() As Nullable(Of Int32)
            Get
                Return _vattypeno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim propOrig As Boolean = False
                value = PropertyModify("vattypeno", value)
                If Nullable.Equals(_vattypeno, value) = False Then
                    propOrig = True
                End If

                If propOrig = True Then
                    Dim _loading = If(_ddx Is Nothing, True, _ddx._loading)
                    ' With no context there is no C_VATTABLE check, so a record built before a
                    ' context is attached can hold any VAT type key.
                    If _loading = False And __checkForeignExists = True Then
                        If value.HasValue Then
                            If Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then
                                Throw New DatabaseNotFoundException($"C_VATTABLE #{value} Does Not Exist In Database [Gl_Bank_Detail]")
                            End If
                        End If
                    End If
                    _Vattype = Nothing
                    _vattypeno = value
                    PropertyHasChanged("vattypeno")
                End If
            End Set
        End Property
        Private _vattypeno As Nullable(Of Int32)
        Private _Vattype As melredor.Common.C_Vattable = Nothing
        ''' <summary>
        ''' Same lazy-load rules as Banktrans.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        <Newtonsoft.Json.JsonIgnore>
        <IgnoreDataMember>
        Public Overridable ReadOnly Property Vattype As melredor.Common.C_Vattable
            Get
                If _vattypeno.HasValue = False Then Return Nothing
                If _Vattype Is Nothing Then
                    If __AutoLoad Then
                        loadVattype()
                    Else
                        Throw New Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
                    End If
                End If

                Return _Vattype
            End Get
        End Property
        ReadOnly Property vattypeno_NiceID As String
            Get
                If vattypeno.HasValue = False Then Return Nothing
                ' Formats the vattypeno property, so it shows the value the loaders read from
                ' "vattype".
                Return vattypeno.ToString
            End Get
        End Property
        Public Function isloadedVattype() As Boolean
            If (_Vattype Is Nothing) Then Return False
            Return True
        End Function
        Public Sub unloadVattype()
            _Vattype = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as loadBanktrans, keyed on vattypeno.
        ''' </summary>
        Public Sub loadVattype(Optional reload As Boolean = False, Optional cached As Boolean = False)
            If _ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadVattype")
                End If
            End If
            If Me.vattypeno.HasValue = False Then
                _Vattype = Nothing
                Exit Sub
            End If
            ' After _FromDictionary reads a new "vattype" value, this comparison is what replaces
            ' the held C_Vattable object.
            If _Vattype Is Nothing OrElse _
                reload = True OrElse _
                ((_Vattype.__primarykey <> Me.vattypeno)) Then

                If cached Then
                    _Vattype = _ddx.LoadCached(Of melredor.Common.C_Vattable)(Me.vattypeno)
                Else
                    _Vattype = _ddx.Load(Of melredor.Common.C_Vattable)(Me.vattypeno)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Same rules as setBanktrans, applied to vattypeno.
        ''' </summary>
        Public Sub setVattype(ob As melredor.Common.C_Vattable)
            Dim _PropertyHasChanged As Boolean
            If isloadedVattype() Then
                If Not (Me.Vattype Is ob) Then
                    _PropertyHasChanged = True
                Else
                    _PropertyHasChanged = False
                End If
            Else
                _PropertyHasChanged = True
            End If
            _Vattype = ob

            If ob Is Nothing Then
                _vattypeno = Nothing
            Else
                If _vattypeno.HasValue AndAlso _vattypeno = ob.__primarykey Then
                    _PropertyHasChanged = False
                Else
                    ' The stored key comes from ob's __primarykey. The "vattype" entry in
                    ' _ToDictionary then reports ob's key.
                    _vattypeno = CType(ob.__primarykey, Int32)
                    _PropertyHasChanged = True
                End If
            End If
            If _PropertyHasChanged = True Then
                PropertyHasChanged("vattypeno")
            End If
        End Sub

        ''' <summary>
        ''' Maps every name that _SanitizeDictionary accepts to its expected type. Navigation names
        ''' are listed with the type of their key. "vattype" and "Vattype" differ only in case. The
        ''' default ordinal comparer accepts both, but a case-insensitive comparer would make Add
        ''' throw on the second one.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, System.Type)
            ' The capacity of 17 is only an initial size. The dictionary grows to hold the 27
            ' names added below.
            Dim employee As New Dictionary(Of String, System.Type)(17)
            employee.Add("bankdetailno", GetType(Int32))
            employee.Add("banktransno", GetType(Nullable(Of Int32)))
            ' _FromDictionary reads only the lower-case key names. A value supplied under a
            ' navigation name such as "Banktrans" is never written to a field.
            employee.Add("Banktrans", GetType(Nullable(Of Int32)))
            employee.Add("existing_auditno", GetType(Nullable(Of Int32)))
            employee.Add("Existing_Audit", GetType(Nullable(Of Int32)))
            employee.Add("existing_gldetailno", GetType(Nullable(Of Int32)))
            employee.Add("Existing_Gldetail", GetType(Nullable(Of Int32)))
            employee.Add("customerno", GetType(Nullable(Of Int32)))
            employee.Add("Customer", GetType(Nullable(Of Int32)))
            employee.Add("supplierno", GetType(Nullable(Of Int32)))
            employee.Add("Supplier", GetType(Nullable(Of Int32)))
            employee.Add("glaccountno", GetType(Nullable(Of Int32)))
            employee.Add("Glaccount", GetType(Nullable(Of Int32)))
            employee.Add("amount", GetType(Decimal))
            employee.Add("debit", GetType(Decimal))
            employee.Add("credit", GetType(Decimal))
            employee.Add("description", GetType(String))
            employee.Add("reference", GetType(String))
            employee.Add("match_auditno", GetType(Nullable(Of Int32)))
            employee.Add("Match_Audit", GetType(Nullable(Of Int32)))
            employee.Add("branchno", GetType(Nullable(Of Int32)))
            employee.Add("Branch", GetType(Nullable(Of Int32)))
            employee.Add("projectno", GetType(Nullable(Of Int32)))
            employee.Add("Project", GetType(Nullable(Of Int32)))
            employee.Add("vatamount", GetType(Decimal))
            ' The stored column and dictionary key is "vattype", not "vattypeno". _Fields,
            ' _FromDictionary, _ToDictionary and _FromSQLReader all use this name, so a rename
            ' must change all four together.
            employee.Add("vattype", GetType(Nullable(Of Int32)))
            employee.Add("Vattype", GetType(Nullable(Of Int32)))
            Return employee
        End Function
        ''' <summary>
        ''' _Fields is rebuilt on every call, so each sanitize builds a new name table before
        ''' passing both dictionaries to DDbase.SanitizeDictionary.
        ''' </summary>
        Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Shadows hides any DDbase member of this name, so a call made through the DDbase type
            ' does not reach this function.
            Return DDbase.SanitizeDictionary(GL.Gl_Bank_Detail._Fields, dict)
        End Function
        ''' <summary>
        ''' Writes fields directly, so no setter rule runs: no clamping, no truncation, no
        ''' 0-to-Nothing mapping, no existence check and no change notification. Missing keys leave
        ''' their fields as they are. DBNull clears a field, and Decimal and Int32 fields become
        ''' zero. Loaded navigation objects are kept, so after a key changes here the navigation
        ''' getter still returns the earlier object until the matching unload or load call is made.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' CType below throws on a value that cannot convert. Any fields handled before that
            ' value have already been overwritten.
            If sanitize Then
                ' dict is passed ByVal, so only the local reference changes; the caller's variable
                ' still refers to its own dictionary.
                dict = _SanitizeDictionary(dict)
            End If
            ' val is reused across keys. Each field is written only inside a successful
            ' TryGetValue, so a missing key never receives the previous value.
            Dim val As Object = Nothing
            If dict.TryGetValue("bankdetailno", val) Then
                If val Is System.DBNull.Value Then
                    _bankdetailno = Nothing
                Else
                    ' CType converts as well as unboxes. A boxed Long 5 becomes 5, while a value
                    ' outside the Int32 range throws OverflowException.
                    _bankdetailno = CType(val, Int32)
                End If
            End If
            If dict.TryGetValue("banktransno", val) Then
                If val Is System.DBNull.Value Then
                    _banktransno = Nothing
                Else
                    ' A boxed Nothing, as _ToDictionary writes for an empty key, becomes an empty
                    ' Nullable. A 0 stays 0 here, unlike in the banktransno setter.
                    _banktransno = CType(val, Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("existing_auditno", val) Then
                If val Is System.DBNull.Value Then
                    _existing_auditno = Nothing
                Else
                    _existing_auditno = CType(val, Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("existing_gldetailno", val) Then
                If val Is System.DBNull.Value Then
                    _existing_gldetailno = Nothing
                Else
                    _existing_gldetailno = CType(val, Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("customerno", val) Then
                If val Is System.DBNull.Value Then
                    _customerno = Nothing
                Else
                    _customerno = CType(val, Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("supplierno", val) Then
                If val Is System.DBNull.Value Then
                    _supplierno = Nothing
                Else
                    _supplierno = CType(val, Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("glaccountno", val) Then
                If val Is System.DBNull.Value Then
                    _glaccountno = Nothing
                Else
                    _glaccountno = CType(val, Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("amount", val) Then
                If val Is System.DBNull.Value Then
                    ' Assigning Nothing to a Decimal stores 0. A DBNull amount then cannot be told
                    ' apart from a stored 0.
                    _amount = Nothing
                Else
                    _amount = CType(val, Decimal)
                End If
            End If
            If dict.TryGetValue("debit", val) Then
                If val Is System.DBNull.Value Then
                    _debit = Nothing
                Else
                    _debit = CType(val, Decimal)
                End If
            End If
            If dict.TryGetValue("credit", val) Then
                If val Is System.DBNull.Value Then
                    _credit = Nothing
                Else
                    _credit = CType(val, Decimal)
                End If
            End If
            If dict.TryGetValue("description", val) Then
                If val Is System.DBNull.Value Then
                    _description = Nothing
                Else
                    ' Stored as given, with no 255-character cut. A longer string is shortened
                    ' only if it later passes through the description setter.
                    _description = CType(val, String)
                End If
            End If
            If dict.TryGetValue("reference", val) Then
                If val Is System.DBNull.Value Then
                    _reference = Nothing
                Else
                    _reference = CType(val, String)
                End If
            End If
            If dict.TryGetValue("match_auditno", val) Then
                If val Is System.DBNull.Value Then
                    _match_auditno = Nothing
                Else
                    ' The Match_Audit cache is not cleared here. Call loadMatch_Audit or
                    ' unloadMatch_Audit after changing this key this way.
                    _match_auditno = CType(val, Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("branchno", val) Then
                If val Is System.DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = CType(val, Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("projectno", val) Then
                If val Is System.DBNull.Value Then
                    _projectno = Nothing
                Else
                    _projectno = CType(val, Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("vatamount", val) Then
                If val Is System.DBNull.Value Then
                    _vatamount = Nothing
                Else
                    ' Not capped here, unlike in _FromSQLReader, which limits vatamount to the
                    ' precision 11 bound.
                    _vatamount = CType(val, Decimal)
                End If
            End If
            If dict.TryGetValue("vattype", val) Then
                If val Is System.DBNull.Value Then
                    _vattypeno = Nothing
                Else
                    ' Reads the "vattype" key into _vattypeno; an entry named "vattypeno" is
                    ' ignored.
                    _vattypeno = CType(val, Nullable(Of Int32))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns only keys and scalar fields, never loaded navigation objects. A Nothing key is
        ''' boxed as Nothing, not DBNull, so reading it back through _FromDictionary goes through
        ''' CType, not the DBNull branch.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' The capacity of 17 equals the number of entries added below.
            Dim employee As New Dictionary(Of String, Object)(17)
            employee.Add("bankdetailno", _bankdetailno)
            ' The Nullable is boxed: an empty key becomes Nothing, and key 7 becomes a boxed Int32
            ' 7.
            employee.Add("banktransno", _banktransno)
            employee.Add("existing_auditno", _existing_auditno)
            employee.Add("existing_gldetailno", _existing_gldetailno)
            employee.Add("customerno", _customerno)
            employee.Add("supplierno", _supplierno)
            employee.Add("glaccountno", _glaccountno)
            ' Amounts are written as held, with no rounding or clamping at this point.
            employee.Add("amount", _amount)
            employee.Add("debit", _debit)
            employee.Add("credit", _credit)
            ' Texts are returned as held. They can exceed 255 characters if they came in through a
            ' loader.
            employee.Add("description", _description)
            employee.Add("reference", _reference)
            employee.Add("match_auditno", _match_auditno)
            employee.Add("branchno", _branchno)
            employee.Add("projectno", _projectno)
            employee.Add("vatamount", _vatamount)
            employee.Add("vattype", _vattypeno)
            Return employee
        End Function
        ''' <summary>
        ''' Copies the current reader row straight into fields, skipping the setters: no
        ''' PropertyModify, no notifications, no existence checks and no truncation. Columns missing
        ''' from colidx leave their field untouched. SQL NULL sets keys to Nothing and Int32 and
        ''' Decimal fields to zero. GetInt32 and GetDecimal throw if the column type does not match.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Int32))
            ' val holds a column ordinal looked up in colidx, not a field value, and is reused for
            ' every column.
            Dim val As Int32 = 0
            If colidx.TryGetValue("bankdetailno", val) Then
                If reader.IsDBNull(val) Then
                    ' SQL NULL in the key column writes 0, the same value a new record starts
                    ' with.
                    _bankdetailno = Nothing
                Else
                    _bankdetailno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("banktransno", val) Then
                If reader.IsDBNull(val) Then
                    _banktransno = Nothing
                Else
                    ' A stored 0 is kept as a value here, unlike in the setter. banktransno can
                    ' then hold 0 after a read, and the Banktrans getter would ask loadBanktrans
                    ' for key 0.
                    _banktransno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("existing_auditno", val) Then
                If reader.IsDBNull(val) Then
                    _existing_auditno = Nothing
                Else
                    _existing_auditno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("existing_gldetailno", val) Then
                If reader.IsDBNull(val) Then
                    _existing_gldetailno = Nothing
                Else
                    _existing_gldetailno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("customerno", val) Then
                If reader.IsDBNull(val) Then
                    _customerno = Nothing
                Else
                    _customerno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("supplierno", val) Then
                If reader.IsDBNull(val) Then
                    _supplierno = Nothing
                Else
                    _supplierno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("glaccountno", val) Then
                If reader.IsDBNull(val) Then
                    _glaccountno = Nothing
                Else
                    _glaccountno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("amount", val) Then
                If reader.IsDBNull(val) Then
                    _amount = Nothing
                Else
                    ' Only the upper bound is applied while reading. A value above
                    ' MaxValuePrecisionScale(12, 2) is lowered without any notification. A value
                    ' below the minimum is kept as read.
                    _amount = Math.Min(reader.GetDecimal(val), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            ' debit and credit get the same upper-only cap as amount.
            If colidx.TryGetValue("debit", val) Then
                If reader.IsDBNull(val) Then
                    _debit = Nothing
                Else
                    _debit = Math.Min(reader.GetDecimal(val), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("credit", val) Then
                If reader.IsDBNull(val) Then
                    _credit = Nothing
                Else
                    _credit = Math.Min(reader.GetDecimal(val), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("description", val) Then
                If reader.IsDBNull(val) Then
                    _description = Nothing
                Else
                    ' An empty string in the column stays an empty string; only SQL NULL writes
                    ' Nothing.
                    _description = reader.GetString(val)
                End If
            End If
            If colidx.TryGetValue("reference", val) Then
                If reader.IsDBNull(val) Then
                    _reference = Nothing
                Else
                    _reference = reader.GetString(val)
                End If
            End If
            If colidx.TryGetValue("match_auditno", val) Then
                If reader.IsDBNull(val) Then
                    _match_auditno = Nothing
                Else
                    ' match_auditno and existing_auditno come from separate columns, even though
                    ' both refer to C_AUDIT_TRAIL.
                    _match_auditno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("branchno", val) Then
                If reader.IsDBNull(val) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("projectno", val) Then
                If reader.IsDBNull(val) Then
                    _projectno = Nothing
                Else
                    _projectno = reader.GetInt32(val)
                End If
            End If
            If colidx.TryGetValue("vatamount", val) Then
                If reader.IsDBNull(val) Then
                    _vatamount = Nothing
                Else
                    ' vatamount is capped with precision 11, matching its setter, not 12 like the
                    ' other amounts.
                    _vatamount = Math.Min(reader.GetDecimal(val), Main.MaxValuePrecisionScale(11, 2))
                End If
            End If
            If colidx.TryGetValue("vattype", val) Then
                If reader.IsDBNull(val) Then
                    _vattypeno = Nothing
                Else
                    ' The "vattype" column feeds _vattypeno, matching the dictionary name.
                    _vattypeno = reader.GetInt32(val)
                End If
            End If
        End Sub

    End Class

End Namespace
