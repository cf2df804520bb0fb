Imports Newtonsoft.Json
Imports System.Runtime.Serialization


Namespace DD.GL
    <Serializable()> _
    <DataContract()> _
    Public Class Gl_Eft_Batch
        Inherits melredor.DDbase

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "GL_EFT_BATCH"
            End Get
        End Property

        ''' <summary>
        ''' The batch number is the key. A value set here goes through the eftbatchno setter, so the
        ''' Object is converted to Integer and Nothing becomes 0.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return eftbatchno
            End Get
            Set(ByVal value As Object)
                eftbatchno = value
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "eftbatchno"
            End Get
        End Property

        Public ReadOnly Property eftbatchno_NiceID() As String
            Get
                Return eftbatchno.ToString()
            End Get
        End Property

        <DataMember()> _
        Public Overridable Property eftbatchno() As Integer
            Get
                Return _eftbatchno
            End Get
            Set(ByVal value As Integer)
                Dim valuechanged As Boolean = False
                ' PropertyModify runs before the comparison, so its return value, not the assigned
                ' one, decides whether a change is raised and what is stored.
                value = PropertyModify("eftbatchno", value)
                If _eftbatchno <> value Then
                    valuechanged = True
                End If
                If valuechanged Then
                    _eftbatchno = value
                    PropertyHasChanged("eftbatchno")

                End If
            End Set
        End Property
        Private _eftbatchno As Integer

        <DataMember()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim valuechanged As Boolean = False
                ' Truncation to 255 characters runs before PropertyModify. It marks the value
                ' changed even when the cut text equals the stored text, so an over-long
                ' assignment always raises PropertyHasChanged. Whatever PropertyModify returns is
                ' stored without a second length check.
                If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : valuechanged = True
                value = PropertyModify("description", value)
                If value Is Nothing Then
                    If Not _description Is Nothing Then valuechanged = True
                ElseIf Not value.Equals(_description) Then
                    valuechanged = True
                End If
                If valuechanged Then
                    _description = value
                    PropertyHasChanged("description")

                End If
            End Set
        End Property
        Private _description As String

        <DataMember()> _
        Public Overridable Property action_date() As System.Nullable(Of DateTime)
            Get
                Return _action_date
            End Get
            Set(ByVal value As System.Nullable(Of DateTime))
                Dim valuechanged As Boolean = False
                value = PropertyModify("action_date", value)
                ' An empty value counts as a change only when a date was set before.
                If Not (value.HasValue) Then
                    If _action_date.HasValue Then valuechanged = True
                ElseIf Not value.Equals(_action_date) Then
                    valuechanged = True
                End If
                If valuechanged Then
                    _action_date = value
                    PropertyHasChanged("action_date")

                End If
            End Set
        End Property
        Private _action_date As System.Nullable(Of DateTime)

        <DataMember()> _
        Public Overridable Property reference_customer() As String
            Get
                Return _reference_customer
            End Get
            Set(ByVal value As String)
                Dim valuechanged As Boolean = False
                ' Same truncation rule as description: anything past 255 characters is cut, and
                ' the cut always counts as a change.
                If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : valuechanged = True
                value = PropertyModify("reference_customer", value)
                If value Is Nothing Then
                    If Not _reference_customer Is Nothing Then valuechanged = True
                ElseIf Not value.Equals(_reference_customer) Then
                    valuechanged = True
                End If
                If valuechanged Then
                    _reference_customer = value
                    PropertyHasChanged("reference_customer")

                End If
            End Set
        End Property
        Private _reference_customer As String

#Region " Object Relations "

        <DataMember()> _
        Public Overridable Property bank_glaccountno() As System.Nullable(Of Integer)
            Get
                Return _bank_glaccountno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                'set any zeros into nulls
                If value = 0 Then value = Nothing

                ' The zero-to-Nothing step above runs before PropertyModify, so 0 and Nothing both
                ' mean no account. For example, assigning 0 when no account is set raises no
                ' change.
                Dim valuechanged As Boolean = False
                value = PropertyModify("bank_glaccountno", value)
                If Not (value.HasValue) Then
                    If _bank_glaccountno.HasValue Then valuechanged = True
                ElseIf Not value.Equals(_bank_glaccountno) Then
                    valuechanged = True
                End If
                If valuechanged Then
                    ' The existence check runs only when there is a context, the value is not
                    ' Nothing, the context is not loading and __checkForeignExists is on. It
                    ' throws before any field is touched, so a failed assignment keeps the old key
                    ' and the loaded account.
                    If Not _ddx Is Nothing AndAlso (value IsNot Nothing) AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Eft_Batch]", value))
                        End If
                    End If
                    ' Dropping the loaded account before storing the new key makes the next
                    ' Bank_Glaccount access load the record for the new key, not return the old
                    ' one.
                    _Bank_Glaccount = Nothing
                    _bank_glaccountno = value
                    PropertyHasChanged("bank_glaccountno")
                End If
            End Set
        End Property
        Private _bank_glaccountno As System.Nullable(Of Integer)

        <JsonIgnore()> _
        <IgnoreDataMember()> _
        <System.ComponentModel.Browsable(True)> _
        Public Overridable ReadOnly Property Bank_Glaccount() As melredor.GL.Glaccount

            Get
                If Not (Me._bank_glaccountno.HasValue) Then
                    ' If there is no FK, then by definition the romote object is null object:
                    Return Nothing
                End If

                ' Without __AutoLoad, reading this before loadBank_Glaccount throws. With it, the
                ' record is loaded here on first access.
                If Me._Bank_Glaccount Is Nothing Then
                    If __AutoLoad Then
                        loadBank_Glaccount()
                    Else
                        Throw New Exception("Attempted to access Bank_Glaccount before calling loadBank_Glaccount [GLACCOUNT]")
                    End If
                End If

                '
                ' Return the remote record:
                '
                Return Me._Bank_Glaccount

            End Get

        End Property
        Private _Bank_Glaccount As melredor.GL.Glaccount = Nothing

        Public ReadOnly Property bank_glaccountno_NiceID() As String
            Get
                If bank_glaccountno Is Nothing Then Return Nothing
                Return bank_glaccountno.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Tells only whether an object is held, not whether it matches the current key.
        ''' </summary>
        Public Function isloadedBank_Glaccount() As Boolean
            If Me._Bank_Glaccount Is Nothing Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        Public Sub unloadBank_Glaccount()

            ' Only the loaded object is dropped and the key stays, so the next access with
            ' __AutoLoad loads it again.
            Me._Bank_Glaccount = Nothing

        End Sub
        Public Sub loadBank_Glaccount(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                ' With __AutoLoad on and no context, this returns quietly and leaves any loaded
                ' account as it is. The getter can then return Nothing even though a key is set.
                If __AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadBank_Glaccount")
                End If
            End If


            ' With no key there is nothing to load, and any loaded account is cleared.
            If Not (Me._bank_glaccountno.HasValue) Then
                Me._Bank_Glaccount = Nothing
                Exit Sub
            End If


            If Not Me._Bank_Glaccount Is Nothing Then
                If Not reload Then
                    ' A loaded account is reused only when reload is False and its primary key
                    ' equals the current key. Any mismatch falls through and the record is pulled
                    ' again.
                    If Me._Bank_Glaccount Is Nothing OrElse Me._Bank_Glaccount.__primarykey <> Me._bank_glaccountno Then
                        ' current cached object is different to what makes sense:
                    Else
                        ' current cached object is up to date, and we aren't instructed to reload - so leave this as it is:
                        Exit Sub
                    End If

                End If

            End If

            '
            ' Pull the record from the database
            '
            If cached Then
                Me._Bank_Glaccount = ddx.LoadCached(Of melredor.GL.Glaccount)(Me._bank_glaccountno)
            Else
                Me._Bank_Glaccount = ddx.Load(Of melredor.GL.Glaccount)(Me._bank_glaccountno)
            End If


        End Sub

        Public Sub setBank_Glaccount(ByVal ob As melredor.GL.Glaccount)

            'This routine deals when Copy to trigger property changed events since the FK may not have physically changed, 
            'but the object references have.

            ' if the current object isnt loaded, and this just came through from loadBank_Glaccount() then we dont need to check
            ' because we know that loadBank_Glaccount would have come first and flagged the property change if it grabbed something.

            'if isloadedBank_Glaccount and loadBank_Glaccount then we do need to flag that property change.

            Dim FlagChange As Boolean

            ' Handing over the same reference as the loaded account counts as no change so far.
            ' Reading Bank_Glaccount here goes through its getter, which returns Nothing when no
            ' key is set.
            If Me.isloadedBank_Glaccount Then

                ' if ob is null then the existing object is different to null (because it exists) so we can safely say it has changed
                If Me.Bank_Glaccount Is ob Then ' this also handles where i am setting something to another null object
                    ' if they are the same object, it doesnt automatically mean that the id hasnt changed
                    FlagChange = False
                Else
                    FlagChange = True
                End If
            Else
                FlagChange = True
            End If
            ' The object is stored before the key is taken from it. This path skips the
            ' PropertyModify call and the existence check that the bank_glaccountno setter runs.
            Me._Bank_Glaccount = ob

            If ob Is Nothing Then

                Me._bank_glaccountno = Nothing

            Else

                'even if object identity is the same, we want to double check in case the user is playing silly-buggers

                If Me._bank_glaccountno.HasValue AndAlso Me._bank_glaccountno = ob.__primarykey Then
                    'no change in id, and object identity, therefore no change in anything!
                    FlagChange = False
                Else
                    ' A different key, or no key before, takes the new record's key through
                    ' Convert.ToInt32, so that key has to convert to an integer.
                    Me._bank_glaccountno = Convert.ToInt32(ob.__primarykey)
                    FlagChange = True
                End If
            End If

            ' The change is reported under the key's name, the same name the bank_glaccountno
            ' setter uses.
            If FlagChange Then PropertyHasChanged("bank_glaccountno")

        End Sub
#End Region
        <DataMember()> _
        Public Overridable Property is_completed() As Boolean
            Get
                Return _is_completed
            End Get
            Set(ByVal value As Boolean)
                Dim valuechanged As Boolean = False
                value = PropertyModify("is_completed", value)
                If _is_completed <> value Then
                    valuechanged = True
                End If
                If valuechanged Then
                    _is_completed = value
                    PropertyHasChanged("is_completed")

                End If
            End Set
        End Property
        Private _is_completed As Boolean

        <DataMember()> _
        Public Overridable Property is_processed() As Boolean
            Get
                Return _is_processed
            End Get
            Set(ByVal value As Boolean)
                Dim valuechanged As Boolean = False
                value = PropertyModify("is_processed", value)
                If _is_processed <> value Then
                    valuechanged = True
                End If
                If valuechanged Then
                    _is_processed = value
                    PropertyHasChanged("is_processed")

                End If
            End Set
        End Property
        Private _is_processed As Boolean

        <DataMember()> _
        Public Overridable Property auditno() As Integer
            Get
                Return _auditno
            End Get
            Set(ByVal value As Integer)
                Dim valuechanged As Boolean = False
                value = PropertyModify("auditno", value)
                If _auditno <> value Then
                    valuechanged = True
                End If
                If valuechanged Then
                    _auditno = value
                    PropertyHasChanged("auditno")

                End If
            End Set
        End Property
        Private _auditno As Integer

#Region " Object Relations "

        <DataMember()> _
        Public Overridable Property customerjournalno() As System.Nullable(Of Integer)
            Get
                Return _customerjournalno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                'set any zeros into nulls
                If value = 0 Then value = Nothing

                Dim valuechanged As Boolean = False
                value = PropertyModify("customerjournalno", value)
                If Not (value.HasValue) Then
                    If _customerjournalno.HasValue Then valuechanged = True
                ElseIf Not value.Equals(_customerjournalno) Then
                    valuechanged = True
                End If
                If valuechanged Then
                    ' Same rules as bank_glaccountno: the existence check comes first, then the
                    ' loaded journal is dropped so the next access loads the new key.
                    If Not _ddx Is Nothing AndAlso (value IsNot Nothing) AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.Customer.Db_Journal)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("DB_JOURNAL #{0} Does Not Exist In Database [Gl_Eft_Batch]", value))
                        End If
                    End If
                    _Customerjournal = Nothing
                    _customerjournalno = value
                    PropertyHasChanged("customerjournalno")
                End If
            End Set
        End Property
        Private _customerjournalno As System.Nullable(Of Integer)

        <System.ComponentModel.Browsable(True)> _
        <JsonIgnore()> _
        <IgnoreDataMember()> _
        Public Overridable ReadOnly Property Customerjournal() As melredor.Customer.Db_Journal

            Get
                If Not (Me._customerjournalno.HasValue) Then
                    ' If there is no FK, then by definition the romote object is null object:
                    Return Nothing
                End If

                ' Without __AutoLoad, reading this before loadCustomerjournal throws. With it, the
                ' record is loaded here on first access.
                If Me._Customerjournal Is Nothing Then
                    If __AutoLoad Then
                        loadCustomerjournal()
                    Else
                        Throw New Exception("Attempted to access Customerjournal before calling loadCustomerjournal [DB_JOURNAL]")
                    End If
                End If

                '
                ' Return the remote record:
                '
                Return Me._Customerjournal

            End Get

        End Property
        Private _Customerjournal As melredor.Customer.Db_Journal = Nothing

        Public ReadOnly Property customerjournalno_NiceID() As String
            Get
                If customerjournalno Is Nothing Then Return Nothing
                Return customerjournalno.ToString()
            End Get
        End Property
        Public Function isloadedCustomerjournal() As Boolean
            If Me._Customerjournal Is Nothing Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        Public Sub unloadCustomerjournal()

            Me._Customerjournal = Nothing

        End Sub
        Public Sub loadCustomerjournal(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadCustomerjournal")
                End If
            End If


            ' With no key there is nothing to load, and any loaded journal is cleared.
            If Not (Me._customerjournalno.HasValue) Then
                Me._Customerjournal = Nothing
                Exit Sub
            End If


            If Not Me._Customerjournal Is Nothing Then
                If Not reload Then
                    ' A loaded journal is reused only when reload is False and its primary key
                    ' matches the current key.
                    If Me._Customerjournal Is Nothing OrElse Me._Customerjournal.__primarykey <> Me._customerjournalno Then
                        ' current cached object is different to what makes sense:
                    Else
                        ' current cached object is up to date, and we aren't instructed to reload - so leave this as it is:
                        Exit Sub
                    End If

                End If

            End If

            '
            ' Pull the record from the database
            '
            If cached Then
                Me._Customerjournal = ddx.LoadCached(Of melredor.Customer.Db_Journal)(Me._customerjournalno)
            Else
                Me._Customerjournal = ddx.Load(Of melredor.Customer.Db_Journal)(Me._customerjournalno)
            End If


        End Sub

        Public Sub setCustomerjournal(ByVal ob As melredor.Customer.Db_Journal)

            'This routine deals when Copy to trigger property changed events since the FK may not have physically changed, 
            'but the object references have.

            ' if the current object isnt loaded, and this just came through from loadCustomerjournal() then we dont need to check
            ' because we know that loadCustomerjournal would have come first and flagged the property change if it grabbed something.

            'if isloadedCustomerjournal and loadCustomerjournal then we do need to flag that property change.

            Dim FlagChange As Boolean

            If Me.isloadedCustomerjournal Then

                ' if ob is null then the existing object is different to null (because it exists) so we can safely say it has changed
                If Me.Customerjournal Is ob Then ' this also handles where i am setting something to another null object
                    ' if they are the same object, it doesnt automatically mean that the id hasnt changed
                    FlagChange = False
                Else
                    FlagChange = True
                End If
            Else
                FlagChange = True
            End If
            ' Same sequence as setBank_Glaccount: store the object, take the key from it, and
            ' report a change under customerjournalno only when the reference or the key differs.
            Me._Customerjournal = ob

            If ob Is Nothing Then

                Me._customerjournalno = Nothing

            Else

                'even if object identity is the same, we want to double check in case the user is playing silly-buggers

                If Me._customerjournalno.HasValue AndAlso Me._customerjournalno = ob.__primarykey Then
                    'no change in id, and object identity, therefore no change in anything!
                    FlagChange = False
                Else
                    Me._customerjournalno = Convert.ToInt32(ob.__primarykey)
                    FlagChange = True
                End If
            End If

            If FlagChange Then PropertyHasChanged("customerjournalno")

        End Sub
#End Region
#Region " Object Relations "

        <DataMember()> _
        Public Overridable Property branchno() As System.Nullable(Of Integer)
            Get
                Return _branchno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                'set any zeros into nulls
                If value = 0 Then value = Nothing

                Dim valuechanged As Boolean = False
                value = PropertyModify("branchno", value)
                If Not (value.HasValue) Then
                    If _branchno.HasValue Then valuechanged = True
                ElseIf Not value.Equals(_branchno) Then
                    valuechanged = True
                End If
                If valuechanged Then
                    ' Same rules as bank_glaccountno: the existence check comes first, then the
                    ' loaded branch is dropped so the next access loads the new key.
                    If Not _ddx Is Nothing AndAlso (value IsNot Nothing) AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Gl_Eft_Batch]", value))
                        End If
                    End If
                    _Branch = Nothing
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property
        Private _branchno As System.Nullable(Of Integer)

        <JsonIgnore()> _
        <IgnoreDataMember()> _
        <System.ComponentModel.Browsable(True)> _
        Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches

            Get
                If Not (Me._branchno.HasValue) Then
                    ' If there is no FK, then by definition the romote object is null object:
                    Return Nothing
                End If

                ' Without __AutoLoad, reading this before loadBranch throws. With it, the record
                ' is loaded here on first access.
                If Me._Branch Is Nothing Then
                    If __AutoLoad Then
                        loadBranch()
                    Else
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If

                '
                ' Return the remote record:
                '
                Return Me._Branch

            End Get

        End Property
        Private _Branch As melredor.Common.C_Branches = Nothing

        Public ReadOnly Property branchno_NiceID() As String
            Get
                If branchno Is Nothing Then Return Nothing
                Return branchno.ToString()
            End Get
        End Property
        Public Function isloadedBranch() As Boolean
            If Me._Branch Is Nothing Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        Public Sub unloadBranch()

            Me._Branch = Nothing

        End Sub
        Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadBranch")
                End If
            End If


            ' With no key there is nothing to load, and any loaded branch is cleared.
            If Not (Me._branchno.HasValue) Then
                Me._Branch = Nothing
                Exit Sub
            End If


            If Not Me._Branch Is Nothing Then
                If Not reload Then
                    ' A loaded branch is reused only when reload is False and its primary key
                    ' matches the current key.
                    If Me._Branch Is Nothing OrElse Me._Branch.__primarykey <> Me._branchno Then
                        ' current cached object is different to what makes sense:
                    Else
                        ' current cached object is up to date, and we aren't instructed to reload - so leave this as it is:
                        Exit Sub
                    End If

                End If

            End If

            '
            ' Pull the record from the database
            '
            If cached Then
                Me._Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(Me._branchno)
            Else
                Me._Branch = ddx.Load(Of melredor.Common.C_Branches)(Me._branchno)
            End If


        End Sub

        Public Sub setBranch(ByVal ob As melredor.Common.C_Branches)

            'This routine deals when Copy to trigger property changed events since the FK may not have physically changed, 
            'but the object references have.

            ' if the current object isnt loaded, and this just came through from loadBranch() then we dont need to check
            ' because we know that loadBranch would have come first and flagged the property change if it grabbed something.

            'if isloadedBranch and loadBranch then we do need to flag that property change.

            Dim FlagChange As Boolean

            If Me.isloadedBranch Then

                ' if ob is null then the existing object is different to null (because it exists) so we can safely say it has changed
                If Me.Branch Is ob Then ' this also handles where i am setting something to another null object
                    ' if they are the same object, it doesnt automatically mean that the id hasnt changed
                    FlagChange = False
                Else
                    FlagChange = True
                End If
            Else
                FlagChange = True
            End If
            ' Same sequence as setBank_Glaccount: store the object, take the key from it, and
            ' report a change under branchno only when the reference or the key differs.
            Me._Branch = ob

            If ob Is Nothing Then

                Me._branchno = Nothing

            Else

                'even if object identity is the same, we want to double check in case the user is playing silly-buggers

                If Me._branchno.HasValue AndAlso Me._branchno = ob.__primarykey Then
                    'no change in id, and object identity, therefore no change in anything!
                    FlagChange = False
                Else
                    Me._branchno = Convert.ToInt32(ob.__primarykey)
                    FlagChange = True
                End If
            End If

            If FlagChange Then PropertyHasChanged("branchno")

        End Sub
#End Region
#Region "Fields and Serialization"

        ''' <summary>
        ''' Maps each accepted dictionary key to its expected type for SanitizeDictionary. The
        ''' navigation names Bank_Glaccount, Customerjournal and Branch are listed as nullable
        ''' integers, but _FromDictionary reads only the key fields.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, System.Type)
            Dim d As New Dictionary(Of String, System.Type)(10)
            d.Add("eftbatchno", GetType(System.Int32))
            d.Add("description", GetType(System.String))
            d.Add("action_date", GetType(System.Nullable(Of DateTime)))
            d.Add("reference_customer", GetType(System.String))
            d.Add("bank_glaccountno", GetType(System.Nullable(Of Integer)))
            d.Add("Bank_Glaccount", GetType(System.Nullable(Of Integer)))
            d.Add("is_completed", GetType(System.Boolean))
            d.Add("is_processed", GetType(System.Boolean))
            d.Add("auditno", GetType(System.Int32))
            d.Add("customerjournalno", GetType(System.Nullable(Of Integer)))
            d.Add("Customerjournal", GetType(System.Nullable(Of Integer)))
            d.Add("branchno", GetType(System.Nullable(Of Integer)))
            d.Add("Branch", GetType(System.Nullable(Of Integer)))
            Return d
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Generic.Dictionary(Of String, Object)) As Generic.Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Deserialize a dictionary of objects into the property fields.
        ''' </summary>
        ''' <param name="dict">Dictionary of objects, keyed on property name</param>
        ''' <param name="sanitize">If set to true, will filter the dictionary for
        ''' only those objects which are relevant to this type and have matching types.</param>
        Public Overrides Sub _FromDictionary(ByVal dict As Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' When asked to, the dictionary is filtered against _Fields before any value is read.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            ' A key missing from the dictionary leaves its field untouched. DBNull maps to 0,
            ' False or Nothing depending on the field type. Values go through CType, so an entry
            ' that cannot convert throws.
            If dict.TryGetValue("eftbatchno", o) Then
                If o Is System.DBNull.Value Then
                    Me._eftbatchno = 0
                Else
                    Me._eftbatchno = CType(o, System.Int32)
                End If
            End If
            ' Strings read here are not cut to 255 characters the way the property setters cut
            ' them.
            If dict.TryGetValue("description", o) Then
                If o Is System.DBNull.Value Then
                    Me._description = Nothing
                Else
                    Me._description = CType(o, System.String)
                End If
            End If
            If dict.TryGetValue("action_date", o) Then
                If o Is System.DBNull.Value Then
                    Me._action_date = Nothing
                Else
                    Me._action_date = CType(o, System.Nullable(Of DateTime))
                End If
            End If
            If dict.TryGetValue("reference_customer", o) Then
                If o Is System.DBNull.Value Then
                    Me._reference_customer = Nothing
                Else
                    Me._reference_customer = CType(o, System.String)
                End If
            End If
            ' Key fields are written straight to their backing fields here. A zero stays 0 instead
            ' of becoming Nothing, and there is no existence check, no PropertyModify call and no
            ' change event. A loaded Bank_Glaccount is not cleared. Its getter returns a loaded
            ' object without comparing keys, while loadBank_Glaccount compares them and reloads on
            ' a mismatch.
            If dict.TryGetValue("bank_glaccountno", o) Then
                If o Is System.DBNull.Value Then
                    Me._bank_glaccountno = Nothing
                Else
                    Me._bank_glaccountno = CType(o, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("is_completed", o) Then
                If o Is System.DBNull.Value Then
                    Me._is_completed = False
                Else
                    Me._is_completed = CType(o, System.Boolean)
                End If
            End If
            If dict.TryGetValue("is_processed", o) Then
                If o Is System.DBNull.Value Then
                    Me._is_processed = False
                Else
                    Me._is_processed = CType(o, System.Boolean)
                End If
            End If
            If dict.TryGetValue("auditno", o) Then
                If o Is System.DBNull.Value Then
                    Me._auditno = 0
                Else
                    Me._auditno = CType(o, System.Int32)
                End If
            End If
            ' As with bank_glaccountno, replacing the key here leaves any loaded Customerjournal
            ' in place.
            If dict.TryGetValue("customerjournalno", o) Then
                If o Is System.DBNull.Value Then
                    Me._customerjournalno = Nothing
                Else
                    Me._customerjournalno = CType(o, System.Nullable(Of Integer))
                End If
            End If
            ' As with bank_glaccountno, replacing the key here leaves any loaded Branch in place.
            If dict.TryGetValue("branchno", o) Then
                If o Is System.DBNull.Value Then
                    Me._branchno = Nothing
                Else
                    Me._branchno = CType(o, System.Nullable(Of Integer))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Holds only scalar fields. Navigation objects are left out, and an empty nullable field
        ''' goes in as Nothing. The keys match the names _FromDictionary reads.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
            Dim d As New Generic.Dictionary(Of String, Object)(10)
            d.Add("eftbatchno", Me._eftbatchno)
            d.Add("description", Me._description)
            d.Add("action_date", Me._action_date)
            d.Add("reference_customer", Me._reference_customer)
            d.Add("bank_glaccountno", Me._bank_glaccountno)
            d.Add("is_completed", Me._is_completed)
            d.Add("is_processed", Me._is_processed)
            d.Add("auditno", Me._auditno)
            d.Add("customerjournalno", Me._customerjournalno)
            d.Add("branchno", Me._branchno)
            Return d
        End Function
        ''' <summary>
        ''' colidx maps a column name to its ordinal, and a column absent from it leaves the field
        ''' unchanged. Like _FromDictionary, this fills backing fields directly, with no truncation,
        ''' no change events and no clearing of loaded related records.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Generic.Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If colidx.TryGetValue("eftbatchno", i) Then
                If reader.IsDBNull(i) Then
                    Me._eftbatchno = 0
                Else
                    Me._eftbatchno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("description", i) Then
                If reader.IsDBNull(i) Then
                    Me._description = Nothing
                Else
                    Me._description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("action_date", i) Then
                If reader.IsDBNull(i) Then
                    Me._action_date = Nothing
                Else
                    Me._action_date = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("reference_customer", i) Then
                If reader.IsDBNull(i) Then
                    Me._reference_customer = Nothing
                Else
                    Me._reference_customer = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("bank_glaccountno", i) Then
                If reader.IsDBNull(i) Then
                    Me._bank_glaccountno = Nothing
                Else
                    Me._bank_glaccountno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("is_completed", i) Then
                If reader.IsDBNull(i) Then
                    Me._is_completed = False
                Else
                    Me._is_completed = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("is_processed", i) Then
                If reader.IsDBNull(i) Then
                    Me._is_processed = False
                Else
                    Me._is_processed = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("auditno", i) Then
                If reader.IsDBNull(i) Then
                    Me._auditno = 0
                Else
                    Me._auditno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("customerjournalno", i) Then
                If reader.IsDBNull(i) Then
                    Me._customerjournalno = Nothing
                Else
                    Me._customerjournalno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("branchno", i) Then
                If reader.IsDBNull(i) Then
                    Me._branchno = Nothing
                Else
                    Me._branchno = reader.GetInt32(i)
                End If
            End If
        End Sub
#End Region
    End Class
End Namespace
