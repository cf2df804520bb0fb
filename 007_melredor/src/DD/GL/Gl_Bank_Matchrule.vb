' Maps one row of the GL_BANK_MATCHRULE table to an object. The row has an integer rule number as
' its key, three free-text columns capped at 255 characters, and seven optional integer references
' to other record types. Every column setter passes the value through PropertyModify and compares
' the result with the stored value. It calls PropertyHasChanged only when something changed.
' Reference setters also turn 0 into Nothing, can check that the target row exists through the
' _ddx context, and drop any cached related object. Each reference has a lazily loaded navigation
' property plus load, unload, isloaded and set helpers that keep the cached object and its id in
' step. Rows come in through _FromSQLReader or _FromDictionary and go out through _ToDictionary,
' and all three read or write the backing fields directly, outside the setter rules.
Imports melredor.GL

Namespace DD.GL


''' <summary>
''' Table Name - GL_BANK_MATCHRULE
''' </summary>
<Serializable> _
<System.Runtime.Serialization.DataContract> Public Class Gl_Bank_Matchrule
    Inherits MelreDor.DDbase

    ''' <summary>
    ''' Overrides of DDbase members that tie this class to its table, expose ruleno as the key and
    ''' name the key column.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __table As String
        Get
            Return "GL_BANK_MATCHRULE"
        End Get
    End Property
    ''' <summary>
    ''' Key accessor typed as Object. The getter boxes ruleno. The setter assigns through the ruleno
    ''' property, so the value is converted to Integer by Visual Basic's runtime conversion and then
    ''' goes through PropertyModify and change notification like any other assignment.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember> Public Overrides Property __primarykey As Object
        Get
            Return ruleno
        End Get
        Set(value As Object)
            ruleno = value
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "ruleno"
        End Get
    End Property


    ' TABLE : GL_BANK_MATCHRULE - Column : RULENO
    ' Type : int, Max Size : , Nullable : False

    '''<summary>
    ''' Table Column Size Min 0 - Max 4 - Int32
    ''' </summary>
    Protected _ruleno As Integer
    ''' <summary>
    ''' Because ruleno is a non-nullable Integer, a rule whose key was never set gives "0" here
    ''' rather than Nothing.
    ''' </summary>
    Public ReadOnly Property ruleno_NiceID As String
        Get
            Return ruleno.ToString
        End Get
    End Property
    <System.Runtime.Serialization.DataMember> Public Overridable Property ruleno As Integer
        Get
            Return _ruleno
        End Get
        Set(value As Integer)

            Dim __changed As Boolean = False

            ' The value stored is whatever PropertyModify returns, not the raw input, and the
            ' change test below runs on that returned value; every setter in this class follows
            ' this order.
            value = PropertyModify("ruleno", value)


            ' Assigning the current value again stores nothing and raises no notification. Unlike
            ' the reference columns, 0 is kept as a real key value here.
            If _ruleno <> value Then
                __changed = True
            End If

            If __changed Then
                _ruleno = value
                PropertyHasChanged("ruleno")
            End If

        End Set
    End Property


    ' TABLE : GL_BANK_MATCHRULE - Column : MATCH_DESCRIPTION
    ' Type : nvarchar, Max Size : 255, Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 255 - String
    ''' </summary>
    Protected _match_description As String
    <System.Runtime.Serialization.DataMember> Public Overridable Property match_description As String
        Get
            Return _match_description
        End Get
        Set(value As String)

            Dim __changed As Boolean = False

            ' Text longer than 255 characters is cut to its first 255 to fit the nvarchar(255)
            ' column. The cut alone marks the property changed, so PropertyHasChanged fires even
            ' when the shortened text equals the stored text.
            If value IsNot Nothing Then
                If value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
            End If

            ' Truncation happens before PropertyModify sees the value.
            value = PropertyModify("match_description", value)


            ' Nothing replacing Nothing is no change, and Nothing replacing text is a change.
            ' String.Equals is an ordinal, case-sensitive compare, so "Fee" replacing "fee" counts
            ' as a change. Any text replacing Nothing also counts, because Equals(Nothing) is
            ' False.
            If value Is Nothing Then
                If _match_description IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_match_description) Then
                __changed = True
            End If

            If __changed Then
                _match_description = value
                PropertyHasChanged("match_description")
            End If

        End Set
    End Property


    ' TABLE : GL_BANK_MATCHRULE - Column : MATCH_BANKNO
    ' Type : int, Max Size : , Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 4 - Int32
    ''' </summary>
    Protected _match_bankno As Integer?

    <System.Runtime.Serialization.DataMember> Public Overridable Property match_bankno As Integer?
        Get
            Return _match_bankno
        End Get
        Set(value As Integer?)

            ' Zero means no bank, so setting 0 stores Nothing. A Nothing input stays Nothing:
            ' Nothing = 0 evaluates to Nothing, which If treats as False.
            If value = 0 Then value = Nothing

            Dim __changed As Boolean = False

            value = PropertyModify("match_bankno", value)

            ' Example: stored 5 and new 5 gives no change. Stored 5 and new 7 or Nothing gives a
            ' change. Stored Nothing and new Nothing gives none.
            If value Is Nothing Then
                If _match_bankno IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_match_bankno) Then
                __changed = True
            End If

            If __changed Then
                ' The existence check runs only when a context is attached, the new value is not
                ' Nothing, the context is not loading and __checkForeignExists is set, so clearing
                ' the link never calls Exists. It throws before any field is touched, so a failed
                ' assignment keeps the old id and any loaded Gl_Bank.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists ANdAlso Not _ddx.Exists(Of Global.melredor.GL.Gl_Bank)(value) Then Throw New DatabaseNotFoundException(String.Format("GL_BANK #{0} Does Not Exist In Database [Gl_Bank_Matchrule]", value))

                ' The cached Gl_Bank belongs to the old id, so it is dropped. The next Match_Bank
                ' access then loads the row for the new id instead of returning a stale object.
                _Match_Bank = Nothing
                _match_bankno = value
                PropertyHasChanged("match_bankno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache for the related Gl_Bank; Nothing means nothing is loaded.
    ''' </summary>
    Private _Match_Bank As Global.melredor.GL.Gl_Bank = Nothing
    <Newtonsoft.Json.JsonIgnore()> <System.ComponentModel.Browsable(True)> <System.Runtime.Serialization.IgnoreDataMember> Public Overridable ReadOnly Property [Match_Bank] As Global.melredor.GL.Gl_Bank
        Get
            ' With no id there is nothing to load, so the getter returns Nothing without touching
            ' the context or the autoload flag.
            If Not _match_bankno.HasValue Then Return Nothing

            If _Match_Bank Is Nothing Then
                ' On a cache miss the getter loads on demand when __AutoLoad is on and throws
                ' otherwise, so code that turns autoload off must call loadMatch_Bank first. With
                ' autoload on but no _ddx context, loadMatch_Bank returns quietly and this getter
                ' returns Nothing.
                If __AutoLoad Then
                    loadMatch_Bank()
                Else
                    Throw New Exception("Attempted to access Match_Bank before calling loadMatch_Bank [GL_BANK]")
                End If
            End If
            Return _Match_Bank
        End Get
    End Property
    Public ReadOnly Property match_bankno_NiceID As String
        Get
            ' Returns Nothing, not an empty string, when no bank is set; otherwise it returns the
            ' id's digits, so 12 gives "12".
            If Not match_bankno.HasValue Then Return Nothing
            Return match_bankno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether a Gl_Bank object is held. An id with nothing loaded yet returns False.
    ''' </summary>
    Public Function isloadedMatch_Bank() As Boolean
        If _Match_Bank Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Drops the cached object but keeps match_bankno. The next Match_Bank access then reloads it
    ''' or throws, depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadMatch_Bank()
        _Match_Bank = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when a matching object is held. cached makes the fetch use
    ''' the context's LoadCached instead of Load.
    ''' </summary>
    Public Sub loadMatch_Bank(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim db As MelreDorContext = _ddx
        ' A missing context is an error only when autoload is off. With autoload on, the method
        ' returns and leaves the cache as it was.
        If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadMatch_Bank")

        ' A null id clears any held object, so no object stays cached once the link is gone.
        If Not _match_bankno.HasValue Then
            _Match_Bank = Nothing
            Exit Sub
        End If

        ' The early exit happens only when an object is held, reload is False and the held
        ' object's key equals the current id. An object held for a different id falls through and
        ' is replaced.
        If _Match_Bank IsNot Nothing Then
            If Not reload Then
                If _Match_Bank Is Nothing OrElse _Match_Bank.__primarykey <> _match_bankno Then
                Else
                    Exit Sub
                End If
            End If
        End If
        ' Whatever Load or LoadCached returns, including Nothing, becomes the cached value.
        If cached Then
            _Match_Bank = db.LoadCached(Of Global.melredor.GL.Gl_Bank)(_match_bankno)
        Else
            _Match_Bank = db.Load(Of Global.melredor.GL.Gl_Bank)(_match_bankno)
        End If
    End Sub
    ''' <summary>
    ''' Links a Gl_Bank the caller already has. It caches the object and copies its key straight
    ''' into match_bankno, without the setter's PropertyModify, zero rule or existence check. A
    ''' notification fires only when the stored id moves or the link is cleared.
    ''' </summary>
    Public Sub setMatch_Bank(ByVal ob As Global.melredor.GL.Gl_Bank)
        Dim chg As Boolean
        ' When an object is already loaded, reading Match_Bank just returns it, so this is a
        ' reference comparison with no load.
        If isloadedMatch_Bank() Then
            If Not ob Is Match_Bank Then chg = True Else chg = False
        Else
            chg = True
        End If
        _Match_Bank = ob
        ' Passing Nothing clears the id. chg keeps the value set above, which is True in both
        ' branches, because a loaded object is never the same reference as Nothing.
        If ob Is Nothing Then
            _match_bankno = Nothing
        Else
            ' Example: with id 5 and nothing loaded, an ob keyed 5 is cached without a
            ' notification. An ob keyed 8 sets the id to 8 and raises PropertyHasChanged.
            If _match_bankno IsNot Nothing AndAlso _match_bankno = ob.__primarykey Then
                chg = False
            Else
                _match_bankno = ob.__primarykey
                chg = True
            End If
        End If
        If chg Then
            PropertyHasChanged("match_bankno")
        End If
    End Sub


    ' TABLE : GL_BANK_MATCHRULE - Column : CUSTOMERNO
    ' Type : int, Max Size : , Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 4 - Int32
    ''' </summary>
    Protected _customerno As Integer?

    <System.Runtime.Serialization.DataMember> Public Overridable Property customerno As Integer?
        Get
            Return _customerno
        End Get
        Set(value As Integer?)

            ' Same zero rule as the bank reference: a customer number of 0 is stored as Nothing.
            If value = 0 Then value = Nothing

            Dim __changed As Boolean = False

            value = PropertyModify("customerno", value)

            If value Is Nothing Then
                If _customerno IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_customerno) Then
                __changed = True
            End If

            If __changed Then
                ' Checks the Dbmaster type for the new number under the same conditions as the
                ' bank check, and throws before any field or cache changes.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists ANdAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Gl_Bank_Matchrule]", value))

                ' Drops the customer loaded for the old number so that Customer fetches the new
                ' one.
                _Customer = Nothing
                _customerno = value
                PropertyHasChanged("customerno")
            End If
        End Set
    End Property

    Private _Customer As Global.melredor.Customer.Dbmaster = Nothing
    <System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember> Public Overridable ReadOnly Property [Customer] As Global.melredor.Customer.Dbmaster
        Get
            If Not _customerno.HasValue Then Return Nothing

            If _Customer Is Nothing Then
                ' Same lazy rule as Match_Bank: load when __AutoLoad is on, otherwise throw and
                ' ask for loadCustomer.
                If __AutoLoad Then
                    loadCustomer()
                Else
                    Throw New Exception("Attempted to access Customer before calling loadCustomer [DBMASTER]")
                End If
            End If
            Return _Customer
        End Get
    End Property
    Public ReadOnly Property customerno_NiceID As String
        Get
            If Not customerno.HasValue Then Return Nothing
            Return customerno.ToString
        End Get
    End Property
    Public Function isloadedCustomer() As Boolean
        If _Customer Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadCustomer()
        _Customer = Nothing
    End Sub
    ''' <summary>
    ''' Same skip-or-fetch rules as loadMatch_Bank, loading a Dbmaster keyed by customerno.
    ''' </summary>
    Public Sub loadCustomer(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim db As MelreDorContext = _ddx
        If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadCustomer")

        If Not _customerno.HasValue Then
            _Customer = Nothing
            Exit Sub
        End If

        If _Customer IsNot Nothing Then
            If Not reload Then
                If _Customer Is Nothing OrElse _Customer.__primarykey <> _customerno Then
                Else
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            _Customer = db.LoadCached(Of Global.melredor.Customer.Dbmaster)(_customerno)
        Else
            _Customer = db.Load(Of Global.melredor.Customer.Dbmaster)(_customerno)
        End If
    End Sub
    ''' <summary>
    ''' Caches the given Dbmaster and writes its key to customerno directly.
    ''' PropertyHasChanged("customerno") fires only when the number moves or is cleared.
    ''' </summary>
    Public Sub setCustomer(ByVal ob As Global.melredor.Customer.Dbmaster)
        Dim chg As Boolean
        If isloadedCustomer() Then
            If Not ob Is Customer Then chg = True Else chg = False
        Else
            chg = True
        End If
        _Customer = ob
        If ob Is Nothing Then
            _customerno = Nothing
        Else
            If _customerno IsNot Nothing AndAlso _customerno = ob.__primarykey Then
                chg = False
            Else
                _customerno = ob.__primarykey
                chg = True
            End If
        End If
        If chg Then
            PropertyHasChanged("customerno")
        End If
    End Sub


    ' TABLE : GL_BANK_MATCHRULE - Column : SUPPLIERNO
    ' Type : int, Max Size : , Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 4 - Int32
    ''' </summary>
    Protected _supplierno As Integer?

    <System.Runtime.Serialization.DataMember> Public Overridable Property supplierno As Integer?
        Get
            Return _supplierno
        End Get
        Set(value As Integer?)

            ' A supplier number of 0 is stored as Nothing, so 0 and Nothing both mean no supplier.
            If value = 0 Then value = Nothing

            Dim __changed As Boolean = False

            value = PropertyModify("supplierno", value)

            If value Is Nothing Then
                If _supplierno IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_supplierno) Then
                __changed = True
            End If

            If __changed Then
                ' Existence check against the Crmaster type. A missing supplier throws
                ' DatabaseNotFoundException with the number in the message, and nothing is stored.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists ANdAlso Not _ddx.Exists(Of Global.melredor.Supplier.Crmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Gl_Bank_Matchrule]", value))

                ' Drops the cached supplier so Supplier cannot return the record for the previous
                ' number.
                _Supplier = Nothing
                _supplierno = value
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property

    Private _Supplier As Global.melredor.Supplier.Crmaster = Nothing
    <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property [Supplier] As Global.melredor.Supplier.Crmaster
        Get
            If Not _supplierno.HasValue Then Return Nothing

            ' An unloaded supplier is fetched only under __AutoLoad; otherwise the access throws.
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
            If Not supplierno.HasValue Then Return Nothing
            Return supplierno.ToString
        End Get
    End Property
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub
    ''' <summary>
    ''' Returns early when the held Crmaster already has supplierno as its key and reload is False;
    ''' otherwise it fetches through Load or LoadCached.
    ''' </summary>
    Public Sub loadSupplier(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim db As MelreDorContext = _ddx
        If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadSupplier")

        If Not _supplierno.HasValue Then
            _Supplier = Nothing
            Exit Sub
        End If

        If _Supplier IsNot Nothing Then
            If Not reload Then
                If _Supplier Is Nothing OrElse _Supplier.__primarykey <> _supplierno Then
                Else
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            _Supplier = db.LoadCached(Of Global.melredor.Supplier.Crmaster)(_supplierno)
        Else
            _Supplier = db.Load(Of Global.melredor.Supplier.Crmaster)(_supplierno)
        End If
    End Sub
    ''' <summary>
    ''' Links a Crmaster without the supplierno setter's checks; a notification is raised unless the
    ''' object's key matches the number already stored.
    ''' </summary>
    Public Sub setSupplier(ByVal ob As Global.melredor.Supplier.Crmaster)
        Dim chg As Boolean
        If isloadedSupplier() Then
            If Not ob Is Supplier Then chg = True Else chg = False
        Else
            chg = True
        End If
        _Supplier = ob
        If ob Is Nothing Then
            _supplierno = Nothing
        Else
            If _supplierno IsNot Nothing AndAlso _supplierno = ob.__primarykey Then
                chg = False
            Else
                _supplierno = ob.__primarykey
                chg = True
            End If
        End If
        If chg Then
            PropertyHasChanged("supplierno")
        End If
    End Sub


    ' TABLE : GL_BANK_MATCHRULE - Column : GLACCOUNTNO
    ' Type : int, Max Size : , Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 4 - Int32
    ''' </summary>
    Protected _glaccountno As Integer?

    <System.Runtime.Serialization.DataMember> Public Overridable Property glaccountno As Integer?
        Get
            Return _glaccountno
        End Get
        Set(value As Integer?)

            ' A GL account number of 0 is stored as Nothing before PropertyModify runs.
            If value = 0 Then value = Nothing

            Dim __changed As Boolean = False

            value = PropertyModify("glaccountno", value)

            If value Is Nothing Then
                If _glaccountno IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_glaccountno) Then
                __changed = True
            End If

            If __changed Then
                ' Existence check against Glaccount, under the same conditions and with the same
                ' throw-before-change order as the other references.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists ANdAlso Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Bank_Matchrule]", value))

                ' Clearing the cache here makes the next Glaccount access load the account for the
                ' new number.
                _Glaccount = Nothing
                _glaccountno = value
                PropertyHasChanged("glaccountno")
            End If
        End Set
    End Property

    Private _Glaccount As Global.melredor.GL.Glaccount = Nothing
    <System.Runtime.Serialization.IgnoreDataMember> <Newtonsoft.Json.JsonIgnore()> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property [Glaccount] As Global.melredor.GL.Glaccount
        Get
            If Not _glaccountno.HasValue Then Return Nothing

            ' Missing cache plus autoload off throws; with autoload on, the getter loads via
            ' loadGlaccount.
            If _Glaccount Is Nothing Then
                If __AutoLoad Then
                    loadGlaccount()
                Else
                    Throw New Exception("Attempted to access Glaccount before calling loadGlaccount [GLACCOUNT]")
                End If
            End If
            Return _Glaccount
        End Get
    End Property
    Public ReadOnly Property glaccountno_NiceID As String
        Get
            If Not glaccountno.HasValue Then Return Nothing
            Return glaccountno.ToString
        End Get
    End Property
    Public Function isloadedGlaccount() As Boolean
        If _Glaccount Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadGlaccount()
        _Glaccount = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the Glaccount keyed by glaccountno unless a matching one is already held and reload
    ''' is False.
    ''' </summary>
    Public Sub loadGlaccount(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim db As MelreDorContext = _ddx
        If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadGlaccount")

        If Not _glaccountno.HasValue Then
            _Glaccount = Nothing
            Exit Sub
        End If

        If _Glaccount IsNot Nothing Then
            If Not reload Then
                If _Glaccount Is Nothing OrElse _Glaccount.__primarykey <> _glaccountno Then
                Else
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            _Glaccount = db.LoadCached(Of Global.melredor.GL.Glaccount)(_glaccountno)
        Else
            _Glaccount = db.Load(Of Global.melredor.GL.Glaccount)(_glaccountno)
        End If
    End Sub
    ''' <summary>
    ''' Links a Glaccount and sets glaccountno from its key, skipping the setter's zero rule and
    ''' existence check.
    ''' </summary>
    Public Sub setGlaccount(ByVal ob As Global.melredor.GL.Glaccount)
        Dim chg As Boolean
        If isloadedGlaccount() Then
            If Not ob Is Glaccount Then chg = True Else chg = False
        Else
            chg = True
        End If
        _Glaccount = ob
        If ob Is Nothing Then
            _glaccountno = Nothing
        Else
            If _glaccountno IsNot Nothing AndAlso _glaccountno = ob.__primarykey Then
                chg = False
            Else
                _glaccountno = ob.__primarykey
                chg = True
            End If
        End If
        If chg Then
            PropertyHasChanged("glaccountno")
        End If
    End Sub


    ' TABLE : GL_BANK_MATCHRULE - Column : DESCRIPTION
    ' Type : nvarchar, Max Size : 255, Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 255 - String
    ''' </summary>
    Protected _description As String
    <System.Runtime.Serialization.DataMember> Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)

            Dim __changed As Boolean = False

            If value IsNot Nothing Then
                ' Same 255-character cut as match_description; the cut by itself forces a change
                ' notification.
                If value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
            End If

            value = PropertyModify("description", value)


            If value Is Nothing Then
                If _description IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_description) Then
                __changed = True
            End If

            If __changed Then
                _description = value
                PropertyHasChanged("description")
            End If

        End Set
    End Property


    ' TABLE : GL_BANK_MATCHRULE - Column : REFERENCE
    ' Type : nvarchar, Max Size : 255, Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 255 - String
    ''' </summary>
    Protected _reference As String
    <System.Runtime.Serialization.DataMember> Public Overridable Property reference As String
        Get
            Return _reference
        End Get
        Set(value As String)

            Dim __changed As Boolean = False

            If value IsNot Nothing Then
                ' Same 255-character cut as the other text columns.
                If value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
            End If

            value = PropertyModify("reference", value)


            ' Case-sensitive, null-aware comparison, as in match_description.
            If value Is Nothing Then
                If _reference IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_reference) Then
                __changed = True
            End If

            If __changed Then
                _reference = value
                PropertyHasChanged("reference")
            End If

        End Set
    End Property


    ' TABLE : GL_BANK_MATCHRULE - Column : BRANCHNO
    ' Type : int, Max Size : , Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 4 - Int32
    ''' </summary>
    Protected _branchno As Integer?

    <System.Runtime.Serialization.DataMember> Public Overridable Property branchno As Integer?
        Get
            Return _branchno
        End Get
        Set(value As Integer?)

            ' A branch number of 0 is stored as Nothing.
            If value = 0 Then value = Nothing

            Dim __changed As Boolean = False

            value = PropertyModify("branchno", value)

            If value Is Nothing Then
                If _branchno IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_branchno) Then
                __changed = True
            End If

            If __changed Then
                ' Existence check against C_Branches; it is skipped while the context is loading
                ' or when __checkForeignExists is off.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists ANdAlso Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Gl_Bank_Matchrule]", value))

                ' Drops the cached branch so it reloads for the new number.
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    Private _Branch As Global.melredor.Common.C_Branches = Nothing
    <System.Runtime.Serialization.IgnoreDataMember> <System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property [Branch] As Global.melredor.Common.C_Branches
        Get
            If Not _branchno.HasValue Then Return Nothing

            ' Loads on first access under __AutoLoad; otherwise it throws and asks for loadBranch.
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
            If Not branchno.HasValue Then Return Nothing
            Return branchno.ToString
        End Get
    End Property
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Same skip-or-fetch rules as the other load methods, for C_Branches keyed by branchno.
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim db As MelreDorContext = _ddx
        If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadBranch")

        If Not _branchno.HasValue Then
            _Branch = Nothing
            Exit Sub
        End If

        If _Branch IsNot Nothing Then
            If Not reload Then
                If _Branch Is Nothing OrElse _Branch.__primarykey <> _branchno Then
                Else
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            _Branch = db.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
        Else
            _Branch = db.Load(Of Global.melredor.Common.C_Branches)(_branchno)
        End If
    End Sub
    Public Sub setBranch(ByVal ob As Global.melredor.Common.C_Branches)
        Dim chg As Boolean
        If isloadedBranch() Then
            If Not ob Is Branch Then chg = True Else chg = False
        Else
            chg = True
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            ' Example: with branchno 3 and an ob keyed 3, the id stays 3 and no notification
            ' fires, even though ob is now cached.
            If _branchno IsNot Nothing AndAlso _branchno = ob.__primarykey Then
                chg = False
            Else
                _branchno = ob.__primarykey
                chg = True
            End If
        End If
        If chg Then
            PropertyHasChanged("branchno")
        End If
    End Sub


    ' TABLE : GL_BANK_MATCHRULE - Column : PROJECTNO
    ' Type : int, Max Size : , Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 4 - Int32
    ''' </summary>
    Protected _projectno As Integer?

    <System.Runtime.Serialization.DataMember> Public Overridable Property projectno As Integer?
        Get
            Return _projectno
        End Get
        Set(value As Integer?)

            ' A project number of 0 is stored as Nothing.
            If value = 0 Then value = Nothing

            Dim __changed As Boolean = False

            value = PropertyModify("projectno", value)

            If value Is Nothing Then
                If _projectno IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_projectno) Then
                __changed = True
            End If

            If __changed Then
                ' Existence check against C_Projects, done before any state changes so a throw
                ' leaves the old project number intact.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists ANdAlso Not _ddx.Exists(Of Global.melredor.Common.C_Projects)(value) Then Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Gl_Bank_Matchrule]", value))

                ' Drops the cached project so it reloads for the new number.
                _Project = Nothing
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property

    Private _Project As Global.melredor.Common.C_Projects = Nothing
    <System.Runtime.Serialization.IgnoreDataMember> <Newtonsoft.Json.JsonIgnore()> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property [Project] As Global.melredor.Common.C_Projects
        Get
            If Not _projectno.HasValue Then Return Nothing

            ' Project loads lazily under __AutoLoad and throws without it.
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
            If Not projectno.HasValue Then Return Nothing
            Return projectno.ToString
        End Get
    End Property
    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadProject()
        _Project = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the C_Projects row keyed by projectno unless a matching one is held and reload is
    ''' False.
    ''' </summary>
    Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim db As MelreDorContext = _ddx
        If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadProject")

        If Not _projectno.HasValue Then
            _Project = Nothing
            Exit Sub
        End If

        If _Project IsNot Nothing Then
            If Not reload Then
                If _Project Is Nothing OrElse _Project.__primarykey <> _projectno Then
                Else
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            _Project = db.LoadCached(Of Global.melredor.Common.C_Projects)(_projectno)
        Else
            _Project = db.Load(Of Global.melredor.Common.C_Projects)(_projectno)
        End If
    End Sub
    ''' <summary>
    ''' Links a C_Projects object and copies its key into projectno directly, bypassing the setter.
    ''' </summary>
    Public Sub setProject(ByVal ob As Global.melredor.Common.C_Projects)
        Dim chg As Boolean
        If isloadedProject() Then
            If Not ob Is Project Then chg = True Else chg = False
        Else
            chg = True
        End If
        _Project = ob
        If ob Is Nothing Then
            _projectno = Nothing
        Else
            If _projectno IsNot Nothing AndAlso _projectno = ob.__primarykey Then
                chg = False
            Else
                _projectno = ob.__primarykey
                chg = True
            End If
        End If
        If chg Then
            PropertyHasChanged("projectno")
        End If
    End Sub


    ' TABLE : GL_BANK_MATCHRULE - Column : VATTYPENO
    ' Type : int, Max Size : , Nullable : True

    '''<summary>
    ''' Table Column Size Min 0 - Max 4 - Int32
    ''' </summary>
    Protected _vattypeno As Integer?

    <System.Runtime.Serialization.DataMember> Public Overridable Property vattypeno As Integer?
        Get
            Return _vattypeno
        End Get
        Set(value As Integer?)

            ' A VAT type number of 0 is stored as Nothing.
            If value = 0 Then value = Nothing

            Dim __changed As Boolean = False

            value = PropertyModify("vattypeno", value)

            If value Is Nothing Then
                If _vattypeno IsNot Nothing Then
                    __changed = True
                End If
            ElseIf Not value.Equals(_vattypeno) Then
                __changed = True
            End If

            If __changed Then
                ' Existence check against C_Vattable; a failing number throws and nothing is
                ' stored.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists ANdAlso Not _ddx.Exists(Of Global.melredor.Common.C_Vattable)(value) Then Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Gl_Bank_Matchrule]", value))

                ' Drops the cached VAT row so the next Vattype access reloads it for the new
                ' number.
                _Vattype = Nothing
                _vattypeno = value
                PropertyHasChanged("vattypeno")
            End If
        End Set
    End Property

    Private _Vattype As Global.melredor.Common.C_Vattable = Nothing
    <System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember> Public Overridable ReadOnly Property [Vattype] As Global.melredor.Common.C_Vattable
        Get
            If Not _vattypeno.HasValue Then Return Nothing

            ' Loads on demand under __AutoLoad; otherwise the access throws and asks for
            ' loadVattype.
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
    Public ReadOnly Property vattypeno_NiceID As String
        Get
            If Not vattypeno.HasValue Then Return Nothing
            Return vattypeno.ToString
        End Get
    End Property
    Public Function isloadedVattype() As Boolean
        If _Vattype Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadVattype()
        _Vattype = Nothing
    End Sub
    ''' <summary>
    ''' Same skip-or-fetch rules as the other load methods, for C_Vattable keyed by vattypeno.
    ''' </summary>
    Public Sub loadVattype(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim db As MelreDorContext = _ddx
        If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadVattype")

        If Not _vattypeno.HasValue Then
            _Vattype = Nothing
            Exit Sub
        End If

        If _Vattype IsNot Nothing Then
            If Not reload Then
                If _Vattype Is Nothing OrElse _Vattype.__primarykey <> _vattypeno Then
                Else
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            _Vattype = db.LoadCached(Of Global.melredor.Common.C_Vattable)(_vattypeno)
        Else
            _Vattype = db.Load(Of Global.melredor.Common.C_Vattable)(_vattypeno)
        End If
    End Sub
    ''' <summary>
    ''' Links a C_Vattable object and writes its key into vattypeno; the notification is named
    ''' "vattypeno".
    ''' </summary>
    Public Sub setVattype(ByVal ob As Global.melredor.Common.C_Vattable)
        Dim chg As Boolean
        If isloadedVattype() Then
            If Not ob Is Vattype Then chg = True Else chg = False
        Else
            chg = True
        End If
        _Vattype = ob
        If ob Is Nothing Then
            _vattypeno = Nothing
        Else
            If _vattypeno IsNot Nothing AndAlso _vattypeno = ob.__primarykey Then
                chg = False
            Else
                _vattypeno = ob.__primarykey
                chg = True
            End If
        End If
        If chg Then
            PropertyHasChanged("vattypeno")
        End If
    End Sub

    ''' <summary>
    ''' Map of field names to types handed to SanitizeDictionary. Navigation names such as
    ''' Match_Bank are listed as Integer?, like their id columns. The VAT reference appears under
    ''' the key "vattype", the key _FromDictionary and _ToDictionary use, rather than the property
    ''' name vattypeno.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' 11 is only the starting capacity; the dictionary grows to hold all 18 entries.
        Dim dict As New Dictionary(Of String, Type)(11)
        dict("ruleno") = GetType(Integer)
        dict("match_description") = GetType(String)
        dict("match_bankno") = GetType(Integer?)
        dict("Match_Bank") = GetType(Integer?)
        dict("customerno") = GetType(Integer?)
        dict("Customer") = GetType(Integer?)
        dict("supplierno") = GetType(Integer?)
        dict("Supplier") = GetType(Integer?)
        dict("glaccountno") = GetType(Integer?)
        dict("Glaccount") = GetType(Integer?)
        dict("description") = GetType(String)
        dict("reference") = GetType(String)
        dict("branchno") = GetType(Integer?)
        dict("Branch") = GetType(Integer?)
        dict("projectno") = GetType(Integer?)
        dict("Project") = GetType(Integer?)
        dict("vattype") = GetType(Integer?)
        dict("Vattype") = GetType(Integer?)
        Return dict
    End Function
    ''' <summary>
    ''' Shared, so callers can filter a dictionary against this class's field map without an
    ''' instance.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes backing fields directly, so none of the setter rules apply: no truncation, no zero
    ''' rule, no PropertyModify, no existence check, no notification. Loaded related objects are not
    ''' dropped either. A key missing from the dictionary leaves its field untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Sanitizing is opt-in. When it is on, the dictionary is replaced by SanitizeDictionary's
        ' result before any field is read.
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim val As Object = Nothing

        If dict.TryGetValue("ruleno", val) Then
            ' DBNull becomes Nothing, which for the non-nullable _ruleno means 0.
            If val Is DBNull.Value Then
                _ruleno = Nothing
            Else
                _ruleno = val
            End If
        End If

        If dict.TryGetValue("match_description", val) Then
            If val Is DBNull.Value Then
                _match_description = Nothing
            Else
                _match_description = val
            End If
        End If

        If dict.TryGetValue("match_bankno", val) Then
            If val Is DBNull.Value Then
                _match_bankno = Nothing
            Else
                ' Object-to-typed assignment uses Visual Basic's runtime conversion. A value that
                ' cannot convert throws here, and fields already assigned earlier in this method
                ' keep their new values.
                _match_bankno = val
            End If
        End If

        If dict.TryGetValue("customerno", val) Then
            If val Is DBNull.Value Then
                _customerno = Nothing
            Else
                _customerno = val
            End If
        End If

        If dict.TryGetValue("supplierno", val) Then
            If val Is DBNull.Value Then
                _supplierno = Nothing
            Else
                _supplierno = val
            End If
        End If

        If dict.TryGetValue("glaccountno", val) Then
            If val Is DBNull.Value Then
                _glaccountno = Nothing
            Else
                _glaccountno = val
            End If
        End If

        If dict.TryGetValue("description", val) Then
            If val Is DBNull.Value Then
                _description = Nothing
            Else
                _description = val
            End If
        End If

        If dict.TryGetValue("reference", val) Then
            If val Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = val
            End If
        End If

        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = val
            End If
        End If

        If dict.TryGetValue("projectno", val) Then
            If val Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = val
            End If
        End If

        ' The VAT id is read from the "vattype" key, not "vattypeno".
        If dict.TryGetValue("vattype", val) Then
            If val Is DBNull.Value Then
                _vattypeno = Nothing
            Else
                _vattypeno = val
            End If
        End If

    End Sub
    ''' <summary>
    ''' Emits the eleven stored columns under the same keys _FromDictionary reads, so the output can
    ''' be fed back in. A null reference id is boxed as Nothing rather than DBNull and reads back as
    ''' Nothing. Navigation objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(11)

        dict("ruleno") = _ruleno
        dict("match_description") = _match_description
        dict("match_bankno") = _match_bankno
        dict("customerno") = _customerno
        dict("supplierno") = _supplierno
        dict("glaccountno") = _glaccountno
        dict("description") = _description
        dict("reference") = _reference
        dict("branchno") = _branchno
        dict("projectno") = _projectno
        dict("vattype") = _vattypeno
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column the query did not return is skipped,
    ''' and its field keeps its old value. Fields are set directly, with no notification and no
    ''' cache reset.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("ruleno", idx) Then
            ' A null key column becomes 0. Integer columns are read with GetInt32 and text columns
            ' with GetString, so the column types must suit those getters.
            If reader.IsDBNull(idx) Then _ruleno = Nothing Else _ruleno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("match_description", idx) Then
            If reader.IsDBNull(idx) Then _match_description = Nothing Else _match_description = reader.GetString(idx)
        End If
        If colidx.TryGetValue("match_bankno", idx) Then
            If reader.IsDBNull(idx) Then _match_bankno = Nothing Else _match_bankno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("customerno", idx) Then
            If reader.IsDBNull(idx) Then _customerno = Nothing Else _customerno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("supplierno", idx) Then
            If reader.IsDBNull(idx) Then _supplierno = Nothing Else _supplierno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("glaccountno", idx) Then
            If reader.IsDBNull(idx) Then _glaccountno = Nothing Else _glaccountno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then _description = Nothing Else _description = reader.GetString(idx)
        End If
        If colidx.TryGetValue("reference", idx) Then
            If reader.IsDBNull(idx) Then _reference = Nothing Else _reference = reader.GetString(idx)
        End If
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then _branchno = Nothing Else _branchno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("projectno", idx) Then
            If reader.IsDBNull(idx) Then _projectno = Nothing Else _projectno = reader.GetInt32(idx)
        End If
        ' The VAT id comes from a column named "vattype".
        If colidx.TryGetValue("vattype", idx) Then
            If reader.IsDBNull(idx) Then _vattypeno = Nothing Else _vattypeno = reader.GetInt32(idx)
        End If
    End Sub

End Class

End Namespace
