' Holds a block of Dbmaster's data-bound properties: plain columns (initial, interest,
' isautoreconcile, leader) and nullable integer keys, each key paired with a lazily loaded related
' record. Every property setter passes the incoming value through propertyModify, compares the
' result with the stored field, and stores it and calls PropertyHasChanged only when the modified
' flag is set. Key setters turn 0 into Nothing, can verify through the _ddx context that the
' target row exists, and drop the held related object so it is fetched again for the new key.
' Related objects come from the load methods, are read through getters that auto-load when
' __AutoLoad is set, and can be assigned directly by the set methods, which keep the key and the
' object in step.
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.OleDb

Namespace DD.Customer
Partial Public Class Dbmaster
	Inherits DDbase


#Region "Properties"


    ''' <summary>
    ''' Fetches the Dbgroupsize row for _groupsizeno into _Groupsize. Without a context it returns
    ''' quietly under __AutoLoad and throws otherwise, so callers relying on auto-load can still see
    ''' Nothing afterwards. A Nothing key clears the object, and a held object whose primary key
    ''' equals the key is kept unless reload is True.
    ''' </summary>
    sub loadGroupsize(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New System.Exception("_ddx DataContext not set - loadGroupsize")
            End If
        End If
        ' With no key there is nothing to fetch, so any held object is discarded to keep object
        ' and key consistent.
        If _groupsizeno is nothing Then
            _Groupsize = Nothing
        Else
            If Not(_Groupsize Is Nothing) Then
                If reload Then
                Else
                    ' The empty branch means the held object belongs to a different key, so
                    ' execution falls through to the fetch; a matching key returns early. Example:
                    ' key 5 with a held object of key 5 returns at once, while key 5 with a held
                    ' object of key 3 refetches.
                    If Not (_Groupsize Is Nothing) AndAlso _Groupsize.__primarykey <> _groupsizeno Then 
                    Else
						Return
					End If
				End If
			Else
            End If
			' cached chooses LoadCached over Load; reload only bypasses the key-match shortcut
			' above, so with cached True the row still comes from LoadCached.
			If cached = True Then
				_Groupsize = ddx.LoadCached(Of Global.melredor.Customer.Dbgroupsize) (_groupsizeno)
			else
				_Groupsize = ddx.Load(Of Global.melredor.Customer.Dbgroupsize) (_groupsizeno)
			End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns the related object directly and rewrites _groupsizeno from its primary key, without
    ''' calling propertyModify or any existence check.
    ''' </summary>
    Public Sub setGroupsize(ob as Global.melredor.Customer.Dbgroupsize)
        Dim modified As Boolean
        ' The identity test only matters when ob is Nothing; for any other ob the key comparison
        ' below decides modified on its own.
        If isloadedGroupsize() Then
			If Not Groupsize Is ob Then
				modified = True
			Else
				modified = False
			End If
        Else
            modified = True
        End If
        
		_Groupsize = ob
        If ob is nothing Then
            _groupsizeno = Nothing
        Else
            ' Key equality wins over object identity. Example: nothing held, _groupsizeno 5, ob
            ' keyed 5 gives modified False, so no change is raised even though _Groupsize was just
            ' assigned.
            If not(_groupsizeno Is Nothing) AndAlso _groupsizeno = ob.__primarykey Then 
				modified = False
            Else
                ' Convert.ToInt32 throws if the primary key cannot be converted to Integer, and by
                ' then _Groupsize has already been replaced.
                _groupsizeno = Convert.ToInt32(ob.__primarykey)
				modified = True
			End If
        End If
        ' The notification names the key column, so listeners see the same name as when the key
        ' itself is set.
        If modified = True Then PropertyHasChanged("groupsizeno")
		
    End Sub


    ''' <summary>
    ''' Text column capped at six characters; it is stored and announced when it differs from
    ''' _initial or when the input had to be cut short.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property initial() as String
        Get
            Return _initial    
        End Get
        Set(ByVal value As String)
			'check if modified
Dim modified as Boolean = False
Dim oValue
				' Truncation forces modified even if the shortened text equals _initial. Example:
				' with _initial "ABCDEF", setting "ABCDEFGH" stores the same text and still calls
				' PropertyHasChanged.
				If not(value is nothing) AndAlso value.length > 6 Then
					value = value.substring(0, 6)
					modified = True
				End If
            ' The six-character cap is applied before propertyModify, and whatever propertyModify
            ' returns is compared and stored as it is.
            oValue = propertyModify("initial", value)
              value = oValue
            ' A Nothing value counts as a change only when the field held text; a non-null value
            ' differs from a Nothing field because Equals with Nothing returns False.
            If value Is Nothing Then
                If Not _initial Is Nothing Then modified = True
            ElseIf Not value.Equals(_initial) Then
                modified = True
            End If
            If modified = True Then
                _initial = value 
                PropertyHasChanged("initial")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key to a Dbinteractions row; 0 and Nothing both mean no related row.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property interactionno() as Nullable(Of Integer)
        Get
            Return _interactionno    
        End Get
        Set(ByVal value As Nullable(Of Integer))
			' Comparing a Nothing value with 0 yields Nothing, which If treats as False, so only
			' an explicit 0 is turned into Nothing here.
			If value = 0 Then value = Nothing
			'check if modified
Dim modified as Boolean = False
Dim oValue
            oValue = propertyModify("interactionno", value)
              ' CType converts the Object returned by propertyModify back to Integer?, so a
              ' Nothing result clears the key.
              value = CType(oValue,Integer?)
            If value Is Nothing Then
                If Not _interactionno Is Nothing Then modified = True
            ElseIf Not value.Equals(_interactionno) Then 
                modified = True
            End If
            If modified = True Then
						' The existence check runs only with a context present, a non-null key, no
						' load in progress and __checkForeignExists on. It throws before any field
						' is touched, so a rejected key leaves both the key and the held object
						' unchanged.
						If Not _ddx is nothing AndAlso Not value is Nothing AndAlso Not _ddx._loading AndAlso __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbinteractions) (value) Then
			    Throw New DatabaseNotFoundException(string.format("DBINTERACTIONS #{0} Does Not Exist In Database [Dbmaster]", value ))
			end if
                ' Dropping the held object makes the Interaction getter fetch the row for the new
                ' key instead of returning the previous one.
                _Interaction = nothing
                _interactionno = value 
                PropertyHasChanged("interactionno")
            End If
        End Set
    End Property

	<System.ComponentModel.Browsable(true)> _
       <System.Runtime.Serialization.IgnoreDataMember()> _
       <Newtonsoft.json.JsonIgnore()> _
    Public Overridable ReadOnly Property Interaction() As Global.melredor.Customer.Dbinteractions
        Get
            ' A Nothing key returns Nothing at once without touching the context or the held
            ' object.
            If _interactionno Is Nothing Then Return Nothing
            If _Interaction Is Nothing Then
				If (__AutoLoad) Then
                ' loadInteraction may return without loading when _ddx is Nothing, so this getter
                ' can still return Nothing although _interactionno has a value.
                loadInteraction()
                Else
                    Throw New System.Exception("Attempted to access Interaction before calling loadInteraction [DBINTERACTIONS]")
				End If
            End If
            Return _Interaction
        End Get
    End Property

	''' <summary>
	''' returns interactionno as string if interactionno object is not Nothing 
	''' </summary>
	''' <remarks>otherwise if interactionno is Nothing, property returns Nothing/null</remarks>
    Public ReadOnly Property interactionno_NiceID() As String 
        Get
			' Reads through the overridable interactionno property, so a derived class's getter
			' decides the text.
			If interactionno Is Nothing Then Return Nothing
			Return interactionno.ToString()
        End Get
    End Property
   ''' <summary>
   ''' Reports only whether an object is held, not whether its key still matches _interactionno.
   ''' </summary>
   Public Function isloadedInteraction() As Boolean
        If _Interaction Is Nothing Then 
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Keeps _interactionno, so the next Interaction read reloads under __AutoLoad or throws
    ''' otherwise.
    ''' </summary>
    Sub unloadInteraction()
        _Interaction = nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadGroupsize, filling _Interaction from the Dbinteractions row keyed by
    ''' _interactionno.
    ''' </summary>
    sub loadInteraction(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New System.Exception("_ddx DataContext not set - loadInteraction")
            End If
        End If
        If _interactionno is nothing Then
            _Interaction = Nothing
        Else
            If Not(_Interaction Is Nothing) Then
                If reload Then
                Else
                    ' A held object with a different primary key is refetched even without reload.
                    If Not (_Interaction Is Nothing) AndAlso _Interaction.__primarykey <> _interactionno Then 
                    Else
						Return
					End If
				End If
			Else
            End If
			If cached = True Then
				_Interaction = ddx.LoadCached(Of Global.melredor.Customer.Dbinteractions) (_interactionno)
			else
				_Interaction = ddx.Load(Of Global.melredor.Customer.Dbinteractions) (_interactionno)
			End If
        End If
    End Sub
    ''' <summary>
    ''' Links a Dbinteractions object directly; the key is taken from the object, not checked with
    ''' Exists.
    ''' </summary>
    Public Sub setInteraction(ob as Global.melredor.Customer.Dbinteractions)
        Dim modified As Boolean
        If isloadedInteraction() Then
			' The getter is read only when an object is held, so this comparison never triggers a
			' fetch.
			If Not Interaction is ob Then
				modified = True
			Else
				modified = False
			End If
        Else
            modified = True
        End If
        
		_Interaction = ob
        ' Clearing with nothing held leaves modified True from above, so a change is raised even
        ' if _interactionno was already Nothing.
        If ob is nothing Then
            _interactionno = Nothing
        Else
            If not(_interactionno Is Nothing) AndAlso _interactionno = ob.__primarykey Then 
				modified = False
            Else
                ' Any held key that differs, or a Nothing key, is replaced by the object's key and
                ' reported.
                _interactionno = Convert.ToInt32(ob.__primarykey)
				modified = True
			End If
        End If
        If modified = True Then PropertyHasChanged("interactionno")
		
    End Sub


    ''' <summary>
    ''' Decimal column held between the bounds that Main.MinValuePrecisionScale and
    ''' Main.MaxValuePrecisionScale return for 9 and 2.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property interest() as Decimal
        Get
            Return _interest    
        End Get
        Set(ByVal value As Decimal)
			If value > Main.MaxValuePrecisionScale(9,2) Then
                ' While _ddx._loading is set an out-of-range value passes through unchanged, so
                ' data read from the store is kept as read; at any other time, including with no
                ' context, it is cut to the bound.
                If Not(_ddx Is Nothing) AndAlso _ddx._loading Then
                Else
					value = Main.MaxValuePrecisionScale(9,2)
				End If
			End If
            ' The lower bound follows the same loading exception as the upper one.
            If value < Main.MinValuePrecisionScale(9,2) Then
                If Not(_ddx Is Nothing) AndAlso _ddx._loading Then
                Else
					value = Main.MinValuePrecisionScale(9,2)
				End If
			End If
			'check if modified
Dim modified as Boolean = False
Dim oValue
            ' Clamping happens before propertyModify, and its result is stored without being
            ' clamped again.
            oValue = propertyModify("interest", value)
              value = oValue
            ' Plain decimal equality, so setting the same amount again raises no change.
            If _interest = value Then
            Else
                modified = True
            End If
            If modified = True Then
                _interest = value 
                PropertyHasChanged("interest")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean flag with no normalisation; only a real change of value is stored and announced.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property isautoreconcile() as boolean
        Get
            Return _isautoreconcile    
        End Get
        Set(ByVal value As boolean)
			'check if modified
Dim modified as Boolean = False
Dim oValue
            ' oValue is an untyped local, so the assignment back to the Boolean relies on
            ' late-bound conversion of whatever propertyModify returns.
            oValue = propertyModify("isautoreconcile", value)
              value = oValue
            If _isautoreconcile = value Then
            Else
                modified = True
            End If
            If modified = True Then
                _isautoreconcile = value 
                PropertyHasChanged("isautoreconcile")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key to a C_Jobfunction row, following the same rules as interactionno: 0 becomes
    ''' Nothing, the existence check may throw, and a change drops _Jobfunction.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property jobfunctionno() as Nullable(Of Integer)
        Get
            Return _jobfunctionno    
        End Get
        Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			'check if modified
Dim modified as Boolean = False
Dim oValue
            oValue = propertyModify("jobfunctionno", value)
              value = CType(oValue,Integer?)
            If value Is Nothing Then
                If Not _jobfunctionno Is Nothing Then modified = True
            ElseIf Not value.Equals(_jobfunctionno) Then 
                modified = True
            End If
            If modified = True Then
						' AndAlso short-circuits, so Exists is reached only with a non-null key
						' and a context that is not loading.
						If Not _ddx is nothing AndAlso Not value is Nothing AndAlso Not _ddx._loading AndAlso __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Jobfunction) (value) Then
			    Throw New DatabaseNotFoundException(string.format("C_JOBFUNCTION #{0} Does Not Exist In Database [Dbmaster]", value ))
			end if
                ' The held C_Jobfunction object is cleared before the key is stored, so
                ' Jobfunction cannot return a row for the old key.
                _Jobfunction = nothing
                _jobfunctionno = value 
                PropertyHasChanged("jobfunctionno")
            End If
        End Set
    End Property

	<System.ComponentModel.Browsable(true)> _
       <System.Runtime.Serialization.IgnoreDataMember()> _
       <Newtonsoft.json.JsonIgnore()> _
    Public Overridable ReadOnly Property Jobfunction() As melredor.Common.C_Jobfunction
        Get
            ' Returns Nothing for a Nothing key; otherwise loads on first access under __AutoLoad,
            ' or throws if loadJobfunction was not called first.
            If _jobfunctionno Is Nothing Then Return Nothing
            If _Jobfunction Is Nothing Then
				If (__AutoLoad) Then
                loadJobfunction()
                Else
                    Throw New System.Exception("Attempted to access Jobfunction before calling loadJobfunction [C_JOBFUNCTION]")
				End If
            End If
            Return _Jobfunction
        End Get
    End Property

	''' <summary>
	''' returns jobfunctionno as string if jobfunctionno object is not Nothing 
	''' </summary>
	''' <remarks>otherwise if jobfunctionno is Nothing, property returns Nothing/null</remarks>
    Public ReadOnly Property jobfunctionno_NiceID() As String 
        Get
			' Goes through the jobfunctionno property, so a derived getter decides the text.
			If jobfunctionno Is Nothing Then Return Nothing
			Return jobfunctionno.ToString()
        End Get
    End Property
   ''' <summary>
   ''' True whenever an object is held, even one whose key no longer matches _jobfunctionno.
   ''' </summary>
   Public Function isloadedJobfunction() As Boolean
        If _Jobfunction Is Nothing Then 
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' The key stays set, so this only forces a fresh fetch on the next Jobfunction read.
    ''' </summary>
    Sub unloadJobfunction()
        _Jobfunction = nothing
    End Sub
    ''' <summary>
    ''' Skips the fetch when _Jobfunction already carries key _jobfunctionno and reload is False.
    ''' Example: key 7 with a held row of key 7 returns at once, while reload True fetches row 7
    ''' again.
    ''' </summary>
    sub loadJobfunction(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New System.Exception("_ddx DataContext not set - loadJobfunction")
            End If
        End If
        If _jobfunctionno is nothing Then
            _Jobfunction = Nothing
        Else
            If Not(_Jobfunction Is Nothing) Then
                If reload Then
                Else
                    If Not (_Jobfunction Is Nothing) AndAlso _Jobfunction.__primarykey <> _jobfunctionno Then 
                    Else
						Return
					End If
				End If
			Else
            End If
			If cached = True Then
				_Jobfunction = ddx.LoadCached(Of melredor.Common.C_Jobfunction) (_jobfunctionno)
			else
				_Jobfunction = ddx.Load(Of melredor.Common.C_Jobfunction) (_jobfunctionno)
			End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns a C_Jobfunction directly; this path passes neither through propertyModify nor
    ''' through the existence check used by the jobfunctionno setter.
    ''' </summary>
    Public Sub setJobfunction(ob as melredor.Common.C_Jobfunction)
        Dim modified As Boolean
        If isloadedJobfunction() Then
			If Not Jobfunction is ob Then
				modified = True
			Else
				modified = False
			End If
        Else
            modified = True
        End If
        
		_Jobfunction = ob
        If ob is nothing Then
            _jobfunctionno = Nothing
        Else
            ' A key that already equals the object's key raises no change, even when the object
            ' instance is new.
            If not(_jobfunctionno Is Nothing) AndAlso _jobfunctionno = ob.__primarykey Then 
				modified = False
            Else
                _jobfunctionno = Convert.ToInt32(ob.__primarykey)
				modified = True
			End If
        End If
        If modified = True Then PropertyHasChanged("jobfunctionno")
		
    End Sub


    ''' <summary>
    ''' Nullable key to a C_Languages row, with the same 0-to-Nothing rule and existence check as
    ''' the other keys in this file.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property languageno() as Nullable(Of Integer)
        Get
            Return _languageno    
        End Get
        Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			'check if modified
Dim modified as Boolean = False
Dim oValue
            oValue = propertyModify("languageno", value)
              value = CType(oValue,Integer?)
            If value Is Nothing Then
                If Not _languageno Is Nothing Then modified = True
            ElseIf Not value.Equals(_languageno) Then 
                modified = True
            End If
            If modified = True Then
						' A key missing from C_Languages throws DatabaseNotFoundException carrying
						' the rejected value, and nothing is changed.
						If Not _ddx is nothing AndAlso Not value is Nothing AndAlso Not _ddx._loading AndAlso __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Languages) (value) Then
			    Throw New DatabaseNotFoundException(string.format("C_LANGUAGES #{0} Does Not Exist In Database [Dbmaster]", value ))
			end if
                ' Clearing _Language keeps the held object from pointing at the previous key's
                ' row.
                _Language = nothing
                _languageno = value 
                PropertyHasChanged("languageno")
            End If
        End Set
    End Property

	<System.ComponentModel.Browsable(true)> _
       <System.Runtime.Serialization.IgnoreDataMember()> _
       <Newtonsoft.json.JsonIgnore()> _
    Public Overridable ReadOnly Property Language() As melredor.Common.C_Languages
        Get
            ' Nothing key gives Nothing; with a key and no held object the getter loads or throws
            ' depending on __AutoLoad.
            If _languageno Is Nothing Then Return Nothing
            If _Language Is Nothing Then
				If (__AutoLoad) Then
                loadLanguage()
                Else
                    Throw New System.Exception("Attempted to access Language before calling loadLanguage [C_LANGUAGES]")
				End If
            End If
            Return _Language
        End Get
    End Property

	''' <summary>
	''' returns languageno as string if languageno object is not Nothing 
	''' </summary>
	''' <remarks>otherwise if languageno is Nothing, property returns Nothing/null</remarks>
    Public ReadOnly Property languageno_NiceID() As String 
        Get
			If languageno Is Nothing Then Return Nothing
			Return languageno.ToString()
        End Get
    End Property
   Public Function isloadedLanguage() As Boolean
        If _Language Is Nothing Then 
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Releases the held language row while keeping languageno.
    ''' </summary>
    Sub unloadLanguage()
        _Language = nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadGroupsize for C_Languages: with no context it returns under __AutoLoad and
    ''' throws otherwise, with no key it clears the object, and with a matching held row it skips
    ''' the fetch.
    ''' </summary>
    sub loadLanguage(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New System.Exception("_ddx DataContext not set - loadLanguage")
            End If
        End If
        If _languageno is nothing Then
            _Language = Nothing
        Else
            If Not(_Language Is Nothing) Then
                If reload Then
                Else
                    If Not (_Language Is Nothing) AndAlso _Language.__primarykey <> _languageno Then 
                    Else
						Return
					End If
				End If
			Else
            End If
			If cached = True Then
				_Language = ddx.LoadCached(Of melredor.Common.C_Languages) (_languageno)
			else
				_Language = ddx.Load(Of melredor.Common.C_Languages) (_languageno)
			End If
        End If
    End Sub
    ''' <summary>
    ''' Example: _Language holds row 2 and ob is another instance keyed 2; the identity test sets
    ''' modified True, the key comparison resets it to False, so the reference is swapped but no
    ''' change is raised.
    ''' </summary>
    Public Sub setLanguage(ob as melredor.Common.C_Languages)
        Dim modified As Boolean
        If isloadedLanguage() Then
			If Not Language is ob Then
				modified = True
			Else
				modified = False
			End If
        Else
            modified = True
        End If
        
		_Language = ob
        If ob is nothing Then
            ' Setting Nothing clears both the object and the key together.
            _languageno = Nothing
        Else
            If not(_languageno Is Nothing) AndAlso _languageno = ob.__primarykey Then 
				modified = False
            Else
                _languageno = Convert.ToInt32(ob.__primarykey)
				modified = True
			End If
        End If
        If modified = True Then PropertyHasChanged("languageno")
		
    End Sub


    ''' <summary>
    ''' Boolean flag stored and announced only when it actually changes.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property leader() as boolean
        Get
            Return _leader    
        End Get
        Set(ByVal value As boolean)
			'check if modified
Dim modified as Boolean = False
Dim oValue
            oValue = propertyModify("leader", value)
              value = oValue
            If _leader = value Then
            Else
                modified = True
            End If
            If modified = True Then
                _leader = value 
                PropertyHasChanged("leader")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key to a Dbleadrating row; 0 is turned into Nothing before propertyModify sees the
    ''' value.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property leadratingno() as Nullable(Of Integer)
        Get
            Return _leadratingno    
        End Get
        Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			'check if modified
Dim modified as Boolean = False
Dim oValue
            oValue = propertyModify("leadratingno", value)
              value = CType(oValue,Integer?)
            If value Is Nothing Then
                If Not _leadratingno Is Nothing Then modified = True
            ElseIf Not value.Equals(_leadratingno) Then 
                modified = True
            End If
            If modified = True Then
						' Existence is only enforced outside context loading and with
						' __checkForeignExists on, so rows read during loading are not checked.
						If Not _ddx is nothing AndAlso Not value is Nothing AndAlso Not _ddx._loading AndAlso __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbleadrating) (value) Then
			    Throw New DatabaseNotFoundException(string.format("DBLEADRATING #{0} Does Not Exist In Database [Dbmaster]", value ))
			end if
                ' Dropping _Leadrating makes the next Leadrating read fetch the row for the new
                ' key.
                _Leadrating = nothing
                _leadratingno = value 
                PropertyHasChanged("leadratingno")
            End If
        End Set
    End Property

	<System.ComponentModel.Browsable(true)> _
       <System.Runtime.Serialization.IgnoreDataMember()> _
       <Newtonsoft.json.JsonIgnore()> _
    Public Overridable ReadOnly Property Leadrating() As Global.melredor.Customer.Dbleadrating
        Get
            ' Returns Nothing for a Nothing key; otherwise fetches through loadLeadrating on first
            ' access under __AutoLoad, or throws if it was not called.
            If _leadratingno Is Nothing Then Return Nothing
            If _Leadrating Is Nothing Then
				If (__AutoLoad) Then
                loadLeadrating()
                Else
                    Throw New System.Exception("Attempted to access Leadrating before calling loadLeadrating [DBLEADRATING]")
				End If
            End If
            Return _Leadrating
        End Get
    End Property

	''' <summary>
	''' returns leadratingno as string if leadratingno object is not Nothing 
	''' </summary>
	''' <remarks>otherwise if leadratingno is Nothing, property returns Nothing/null</remarks>
    Public ReadOnly Property leadratingno_NiceID() As String 
        Get
			If leadratingno Is Nothing Then Return Nothing
			Return leadratingno.ToString()
        End Get
    End Property
   ''' <summary>
   ''' Checks only whether an object is held, not which key it has.
   ''' </summary>
   Public Function isloadedLeadrating() As Boolean
        If _Leadrating Is Nothing Then 
            Return False
        Else
            Return True
        End If
    End Function
    Sub unloadLeadrating()
        _Leadrating = nothing
    End Sub
    ''' <summary>
    ''' Fetches the Dbleadrating row for _leadratingno; a held row with the same primary key is
    ''' reused unless reload is True, and cached selects LoadCached over Load.
    ''' </summary>
    sub loadLeadrating(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New System.Exception("_ddx DataContext not set - loadLeadrating")
            End If
        End If
        If _leadratingno is nothing Then
            _Leadrating = Nothing
        Else
            If Not(_Leadrating Is Nothing) Then
                If reload Then
                Else
                    If Not (_Leadrating Is Nothing) AndAlso _Leadrating.__primarykey <> _leadratingno Then 
                    Else
						Return
					End If
				End If
			Else
            End If
			If cached = True Then
				_Leadrating = ddx.LoadCached(Of Global.melredor.Customer.Dbleadrating) (_leadratingno)
			else
				_Leadrating = ddx.Load(Of Global.melredor.Customer.Dbleadrating) (_leadratingno)
			End If
        End If
    End Sub
    ''' <summary>
    ''' Links a Dbleadrating object and copies its primary key into _leadratingno, raising a change
    ''' for leadratingno when the key differs or when clearing.
    ''' </summary>
    Public Sub setLeadrating(ob as Global.melredor.Customer.Dbleadrating)
        Dim modified As Boolean
        If isloadedLeadrating() Then
			If Not Leadrating is ob Then
				modified = True
			Else
				modified = False
			End If
        Else
            modified = True
        End If
        
		_Leadrating = ob
        If ob is nothing Then
            _leadratingno = Nothing
        Else
            ' Key equality decides modified whenever ob is not Nothing, so the identity result
            ' above is discarded in that case.
            If not(_leadratingno Is Nothing) AndAlso _leadratingno = ob.__primarykey Then 
				modified = False
            Else
                _leadratingno = Convert.ToInt32(ob.__primarykey)
				modified = True
			End If
        End If
        If modified = True Then PropertyHasChanged("leadratingno")
		
    End Sub


    ''' <summary>
    ''' Nullable key to a Dbleadsource row, normalised, checked and stored like the other keys here.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property leadsourceno() as Nullable(Of Integer)
        Get
            Return _leadsourceno    
        End Get
        Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			'check if modified
Dim modified as Boolean = False
Dim oValue
            oValue = propertyModify("leadsourceno", value)
              value = CType(oValue,Integer?)
            If value Is Nothing Then
                If Not _leadsourceno Is Nothing Then modified = True
            ElseIf Not value.Equals(_leadsourceno) Then 
                modified = True
            End If
            If modified = True Then
						' A rejected key throws before _Leadsource is cleared, so the held object
						' stays valid for the old key.
						If Not _ddx is nothing AndAlso Not value is Nothing AndAlso Not _ddx._loading AndAlso __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbleadsource) (value) Then
			    Throw New DatabaseNotFoundException(string.format("DBLEADSOURCE #{0} Does Not Exist In Database [Dbmaster]", value ))
			end if
                _Leadsource = nothing
                _leadsourceno = value 
                PropertyHasChanged("leadsourceno")
            End If
        End Set
    End Property

	<System.ComponentModel.Browsable(true)> _
       <System.Runtime.Serialization.IgnoreDataMember()> _
       <Newtonsoft.json.JsonIgnore()> _
    Public Overridable ReadOnly Property Leadsource() As Global.melredor.Customer.Dbleadsource
        Get
            ' Returns Nothing without a key; otherwise auto-loads the row or throws, depending on
            ' __AutoLoad.
            If _leadsourceno Is Nothing Then Return Nothing
            If _Leadsource Is Nothing Then
				If (__AutoLoad) Then
                loadLeadsource()
                Else
                    Throw New System.Exception("Attempted to access Leadsource before calling loadLeadsource [DBLEADSOURCE]")
				End If
            End If
            Return _Leadsource
        End Get
    End Property

	''' <summary>
	''' returns leadsourceno as string if leadsourceno object is not Nothing 
	''' </summary>
	''' <remarks>otherwise if leadsourceno is Nothing, property returns Nothing/null</remarks>
    Public ReadOnly Property leadsourceno_NiceID() As String 
        Get
			If leadsourceno Is Nothing Then Return Nothing
			Return leadsourceno.ToString()
        End Get
    End Property
   ''' <summary>
   ''' A held object counts as loaded regardless of whether its key still equals _leadsourceno.
   ''' </summary>
   Public Function isloadedLeadsource() As Boolean
        If _Leadsource Is Nothing Then 
            Return False
        Else
            Return True
        End If
    End Function
    Sub unloadLeadsource()
        _Leadsource = nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadGroupsize, filling _Leadsource from the Dbleadsource row keyed by
    ''' _leadsourceno.
    ''' </summary>
    sub loadLeadsource(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New System.Exception("_ddx DataContext not set - loadLeadsource")
            End If
        End If
        If _leadsourceno is nothing Then
            _Leadsource = Nothing
        Else
            If Not(_Leadsource Is Nothing) Then
                If reload Then
                Else
                    If Not (_Leadsource Is Nothing) AndAlso _Leadsource.__primarykey <> _leadsourceno Then 
                    Else
						Return
					End If
				End If
			Else
            End If
			If cached = True Then
				_Leadsource = ddx.LoadCached(Of Global.melredor.Customer.Dbleadsource) (_leadsourceno)
			else
				_Leadsource = ddx.Load(Of Global.melredor.Customer.Dbleadsource) (_leadsourceno)
			End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns a Dbleadsource object directly without an existence check; Convert.ToInt32 throws if
    ''' its primary key cannot become an Integer.
    ''' </summary>
    Public Sub setLeadsource(ob as Global.melredor.Customer.Dbleadsource)
        Dim modified As Boolean
        If isloadedLeadsource() Then
			If Not Leadsource is ob Then
				modified = True
			Else
				modified = False
			End If
        Else
            modified = True
        End If
        
		_Leadsource = ob
        If ob is nothing Then
            _leadsourceno = Nothing
        Else
            If not(_leadsourceno Is Nothing) AndAlso _leadsourceno = ob.__primarykey Then 
				modified = False
            Else
                _leadsourceno = Convert.ToInt32(ob.__primarykey)
				modified = True
			End If
        End If
        If modified = True Then PropertyHasChanged("leadsourceno")
		
    End Sub


    ''' <summary>
    ''' Nullable key to a Dbleadstatus row; 0 means no status and is stored as Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
      Public Overridable Property leadstatusno() as Nullable(Of Integer)
        Get
            Return _leadstatusno    
        End Get
        Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			'check if modified
Dim modified as Boolean = False
Dim oValue
            oValue = propertyModify("leadstatusno", value)
              value = CType(oValue,Integer?)
            If value Is Nothing Then
                If Not _leadstatusno Is Nothing Then modified = True
            ElseIf Not value.Equals(_leadstatusno) Then 
                modified = True
            End If
            If modified = True Then
						' Only a changed, non-null key reaches this check, and a missing
						' Dbleadstatus row throws before any field changes.
						If Not _ddx is nothing AndAlso Not value is Nothing AndAlso Not _ddx._loading AndAlso __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbleadstatus) (value) Then
			    Throw New DatabaseNotFoundException(string.format("DBLEADSTATUS #{0} Does Not Exist In Database [Dbmaster]", value ))
			end if
                ' Clearing the held status object before storing the key keeps Leadstatus from
                ' returning the row for the previous key.
                _Leadstatus = nothing
                _leadstatusno = value 
                PropertyHasChanged("leadstatusno")
            End If
        End Set
    End Property

	<System.ComponentModel.Browsable(true)> _
       <System.Runtime.Serialization.IgnoreDataMember()> _
       <Newtonsoft.json.JsonIgnore()> _
    Public Overridable ReadOnly Property Leadstatus() As Global.melredor.Customer.Dbleadstatus
        Get
            ' Without a key the getter returns Nothing; with a key and no held object it calls
            ' loadLeadstatus under __AutoLoad and throws otherwise.
            If _leadstatusno Is Nothing Then Return Nothing
            If _Leadstatus Is Nothing Then
				If (__AutoLoad) Then
                loadLeadstatus()
                Else
                    Throw New System.Exception("Attempted to access Leadstatus before calling loadLeadstatus [DBLEADSTATUS]")
				End If
            End If
            Return _Leadstatus
        End Get
    End Property

	''' <summary>
	''' returns leadstatusno as string if leadstatusno object is not Nothing 
	''' </summary>
	''' <remarks>otherwise if leadstatusno is Nothing, property returns Nothing/null</remarks>
    Public ReadOnly Property leadstatusno_NiceID() As String 
        Get
			' Reads through the leadstatusno property, so a derived getter decides the text.
			If leadstatusno Is Nothing Then Return Nothing
			Return leadstatusno.ToString()
        End Get
    End Property
   ''' <summary>
   ''' True whenever a status object is held, whatever its key.
   ''' </summary>
   Public Function isloadedLeadstatus() As Boolean
        If _Leadstatus Is Nothing Then 
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Clears only the object, so the next Leadstatus read reloads under __AutoLoad or throws.
    ''' </summary>
    Sub unloadLeadstatus()
        _Leadstatus = nothing
    End Sub

	#End Region
End Class
End Namespace
