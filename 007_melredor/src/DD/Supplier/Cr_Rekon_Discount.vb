' Maps one row of the CR_REKON_DISCOUNT table to an object that holds an integer key, five
' optional integer links to other records, two strings and two decimals. Each link pairs a
' nullable number field with a lazily loaded object field. Assigning the number clears the cached
' object and can check that the target exists through the context. The matching set method works
' the other way and copies the number from a given object's key. Property setters pass values
' through PropertyModify and call PropertyHasChanged only on a real change, while _FromDictionary
' and _FromSQLReader write the backing fields directly.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace DD.Supplier

''' <summary>
''' Only members marked DataMember are in the data contract. The linked objects carry
''' IgnoreDataMember and JsonIgnore, so a serialized copy holds just the link numbers, and the
''' objects must be reloaded or set again after deserializing.
''' </summary>
<Serializable> <DataContract()> _
Public Class Cr_Rekon_Discount
    Inherits DDBase



    ''' <summary>
    ''' Fixed table name given to the base class. It is excluded from serialization like the other
    ''' double-underscore members.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "CR_REKON_DISCOUNT"
        End Get
    End Property

    ''' <summary>
    ''' Exposes the key as Object for the base class. The setter converts with CType, so a value
    ''' that cannot convert to Integer throws an exception.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Me.rekondiscountno
        End Get
        Set(ByVal value As Object)
            ' Assigns through the public property rather than the field, so PropertyModify and the
            ' change notification both run.
            Me.rekondiscountno = CType(value, Integer)
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Must stay in step with the rekondiscountno property and the dictionary and reader
            ' keys below, which use the same spelling.
            Return "rekondiscountno"
        End Get
    End Property

#Region "Properties - Table: CR_REKON_DISCOUNT"

    ''' <summary>
    ''' This is used to display the REKONDISCOUNTNO
    ''' </summary>
    ''' <value>NiceID for rekondiscountno</value>
    ''' <returns>This returns a String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property rekondiscountno_NiceID As String
        Get
            ' Unlike the other NiceID properties this one never returns Nothing, because the key
            ' is a plain Integer; an unset key yields "0".
            Return Me.rekondiscountno.ToString
        End Get
    End Property


    ''' <summary>
    ''' Plain Integer with no null state; it stays 0 until assigned or loaded.
    ''' </summary>
    Dim _rekondiscountno As Integer
    ''' <summary>
    ''' rekondiscountno : 
    ''' </summary>
    ''' <value>SERIAL NOT NULL</value>
    ''' <returns>This returns a Integer</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property rekondiscountno As Integer
        Get
            Return _rekondiscountno
        End Get
        Set(ByVal value As Integer)
            Dim modified As Boolean = False

            ' PropertyModify may replace the incoming value, so the change test below compares its
            ' result rather than the caller's argument.
            value = CType(Me.PropertyModify("rekondiscountno", value), Integer)

            ' Assigning the value already held is a no-op and raises no change notification.
            If _rekondiscountno <> value Then
                modified = True
            End If

            If modified Then
                _rekondiscountno = value
                Me.PropertyHasChanged("rekondiscountno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link number for a Cr_Discount record. Nothing means no link, and the setter turns 0 into
    ''' Nothing.
    ''' </summary>
    Dim _crdiscountno as Nullable(Of Integer)
    ''' <summary>
    ''' crdiscountno : 
    ''' </summary>
    ''' <value>serial</value>
    ''' <returns>This returns a Integer</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property crdiscountno As Nullable(Of Integer)
        Get
            Return _crdiscountno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim modified As Boolean = False

            ' Zero is treated as "no link". When value is already Nothing the comparison yields
            ' Nothing, which If treats as False, so a null stays null. For example, assigning 0
            ' while the field holds 5 stores Nothing and reports a change to crdiscountno.
            If value = 0 Then value = Nothing

            value = CType(Me.PropertyModify("crdiscountno", value), Nullable(Of Integer))

            ' Nothing replacing Nothing is no change; otherwise Nullable.Equals compares the
            ' numbers, so 5 against 5 is unchanged and 5 against Nothing is changed.
            If Not value.HasValue Then
                If _crdiscountno.HasValue = True Then
                    modified = True
                End If
            Else
                If Not value.Equals(_crdiscountno) Then
                    modified = True
                End If
            End If

            If modified Then
                ' Checks existence only when a context is attached, the new value is not Nothing,
                ' the context is not loading and __checkForeignExists is set. The throw happens
                ' before any field is written, so a rejected number leaves both the old number and
                ' the cached object in place.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) AndAlso Not _ddx.Exists(of melredor.Supplier.Cr_Discount)(value) Then
                    Throw New DatabaseNotFoundException( String.Format(  "CR_DISCOUNT #{0} Does Not Exist In Database [Cr_Rekon_Discount]" , value ) )
                End If

                ' Dropping the cached object makes the next Crdiscount read load the record for
                ' the new number instead of returning the one for the old number.
                Me._Crdiscount = Nothing
                _crdiscountno = value
                Me.PropertyHasChanged("crdiscountno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached linked object. Nothing means either not loaded yet or no link; check crdiscountno to
    ''' tell the two apart.
    ''' </summary>
    Dim _Crdiscount as melredor.Supplier.Cr_Discount = Nothing
    ''' <summary>
    ''' Cr_Discount : 
    ''' </summary>
    ''' <value>An Loaded Instance Of Cr_Discount</value>
    ''' <returns>This returns a Lazy Loaded instance of Cr_Discount</returns>
    ''' <remarks></remarks>
    <Browsable(True)><Newtonsoft.Json.JsonIgnore()> <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Crdiscount() As melredor.Supplier.Cr_Discount
        Get
            ' For a Nullable, Is Nothing and Not HasValue test the same thing. With no link,
            ' Nothing is returned without touching the context or the auto-load setting.
            If _crdiscountno is Nothing OrElse Not _crdiscountno.HasValue Then Return Nothing

            ' Without __AutoLoad, the caller must call loadCrdiscount or setCrdiscount first or
            ' this throws. With it, the getter can still return Nothing when no context is
            ' attached, because loadCrdiscount then returns silently.
            If _Crdiscount Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadCrdiscount()
                Else
                    Throw New Exception("Attempted to access Crdiscount before calling loadCrdiscount [CR_DISCOUNT]")
                End If
            End If
            Return _Crdiscount
        End Get
    End Property
    ''' <summary>
    ''' This is used to display the CRDISCOUNTNO
    ''' </summary>
    ''' <value>NiceID for crdiscountno</value>
    ''' <returns>This returns a String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property crdiscountno_NiceID As String
        Get
            ' Returns Nothing rather than an empty string when there is no link.
            If Me.crdiscountno Is Nothing Then Return Nothing
            Return Me.crdiscountno.ToString
        End Get
    End Property


    ''' <summary>
    ''' [Lazy Loading Test] Test to see if the foreign key property for Crdiscount has been initialised.
    ''' </summary>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Function isloadedCrdiscount() As Boolean
        ' Reports only whether an object is cached, not whether it matches the current number. The
        ' property setter clears the cache, but the dictionary and reader loaders do not.
        If _Crdiscount Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unload reference to Cr_Discount
    ''' </summary>
    ''' <remarks>this releases an reference to the loaded object</remarks>
    Public Sub unloadCrdiscount()
        ' Leaves crdiscountno untouched. The next Crdiscount read reloads the record or throws,
        ' depending on __AutoLoad.
        _Crdiscount = Nothing
    End Sub

    ''' <summary>
    ''' [Lazy Load Handler] Loads the Cr_Discount into the Crdiscount property.
    ''' </summary>
    ''' <remarks>
    ''' Automatically called by Crdiscount property, but can be called directly.    
    ''' '''Loads from Linked Database Object (ei DDR)
    ''' </remarks>
    Public Sub loadCrdiscount(Optional reload As Boolean = False, Optional cached As Boolean = false)
        Dim ddx As MelreDorContext = Me._ddx
        ' With no context, auto-load mode gives up quietly and leaves any cached object as it is;
        ' otherwise the missing context is an error.
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
	            Return
	        else
	            throw new exception( "_ddx DataContext not set - loadCrdiscount" ) 
            End If
        End If

        ' With no link number, any stale cached object is dropped so Crdiscount cannot return a
        ' record the row no longer points to.
        If Not _crdiscountno.HasValue Then
            Me._Crdiscount = Nothing
            Return  
        End If
        
        ' A cached object is kept unless reload is True. Even then it is refetched only when its
        ' key differs from the number. For example, with key 7 cached and number 7, nothing is
        ' fetched; after the number becomes 9 through _FromDictionary, record 9 is fetched.
        If Me._Crdiscount IsNot Nothing Then
            If reload = False Then Exit Sub
            
            If Me._Crdiscount IsNot Nothing AndAlso CType(Me._Crdiscount, Cr_Discount).__primarykey = _crdiscountno Then Exit Sub
        End If
        
		' The cached flag chooses the context's LoadCached over Load. Whatever either returns is
		' stored, including Nothing.
		IF cached then
        	Me._Crdiscount = ddx.LoadCached(Of melredor.Supplier.Cr_Discount)( _crdiscountno )
        Else
        	Me._Crdiscount = ddx.Load(Of melredor.Supplier.Cr_Discount)( _crdiscountno )
        End if     
    End Sub

    ''' <summary>
    ''' Sets the Crdiscount to the supplied instance of Cr_Discount
    ''' </summary>
    ''' <remarks>
    ''' Used for Linq query results and sub-classing.
    ''' 
    ''' </remarks>
    Public Sub setCrdiscount(ob As melredor.Supplier.Cr_Discount)
        ' The first guess at "modified" is reference inequality with the cached object; when
        ' nothing is cached any call counts as a change so far.
        Dim modified As Boolean
        If isloadedCrdiscount() Then
            modified = IIf(Me.Crdiscount IsNot ob, True, False)
        Else
            modified = True
        End If

        ' The object is stored before the number is synced. Nothing clears the number, an equal
        ' key cancels the notification even for a different instance, and a new key is copied in.
        ' For example, with number 4 an object keyed 4 raises nothing, while one keyed 6 stores 6
        ' and notifies crdiscountno.
        Me._Crdiscount = ob
        If ob is Nothing Then
            _crdiscountno = Nothing
        Else If _crdiscountno IsNot Nothing AndAlso _crdiscountno = ob.__primarykey Then
            modified = False
        Else
            ' Unlike the property setter, this path skips PropertyModify and the existence check,
            ' because the object is taken as given.
            _crdiscountno = Convert.ToInt32(CType(ob, Cr_Discount).__primarykey)
            modified = True
        End If

        If modified Then
            Me.PropertyHasChanged("crdiscountno")
        End If
    End Sub

    ''' <summary>
    ''' Link number for a Cr_Recon record. It has the same zero-to-Nothing, existence-check and
    ''' cache-clearing rules as crdiscountno.
    ''' </summary>
    Dim _cr_reconno as Nullable(Of Integer)
    ''' <summary>
    ''' cr_reconno : 
    ''' </summary>
    ''' <value>serial</value>
    ''' <returns>This returns a Integer</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property cr_reconno As Nullable(Of Integer)
        Get
            Return _cr_reconno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim modified As Boolean = False

            ' Zero means "no recon link" here too. Nothing compared with 0 yields Nothing, so an
            ' existing null is left alone.
            If value = 0 Then value = Nothing

            value = CType(Me.PropertyModify("cr_reconno", value), Nullable(Of Integer))

            If Not value.HasValue Then
                If _cr_reconno.HasValue = True Then
                    modified = True
                End If
            Else
                If Not value.Equals(_cr_reconno) Then
                    modified = True
                End If
            End If

            If modified Then
                ' Validates against Cr_Recon records under the same context, loading and
                ' __checkForeignExists conditions as the discount link.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) AndAlso Not _ddx.Exists(of melredor.Supplier.Cr_Recon)(value) Then
                    Throw New DatabaseNotFoundException( String.Format(  "CR_RECON #{0} Does Not Exist In Database [Cr_Rekon_Discount]" , value ) )
                End If

                ' Forgets the loaded Cr_Recon so it cannot disagree with the new number.
                Me._Cr_Recon = Nothing
                _cr_reconno = value
                Me.PropertyHasChanged("cr_reconno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached Cr_Recon object, filled by loadCr_Recon or setCr_Recon and cleared whenever
    ''' cr_reconno is assigned a different value.
    ''' </summary>
    Dim _Cr_Recon as melredor.Supplier.Cr_Recon = Nothing
    ''' <summary>
    ''' Cr_Recon : 
    ''' </summary>
    ''' <value>An Loaded Instance Of Cr_Recon</value>
    ''' <returns>This returns a Lazy Loaded instance of Cr_Recon</returns>
    ''' <remarks></remarks>
    <Browsable(True)><Newtonsoft.Json.JsonIgnore()> <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Cr_Recon() As melredor.Supplier.Cr_Recon
        Get
            ' No recon number means Nothing is returned immediately, whatever the auto-load
            ' setting.
            If _cr_reconno is Nothing OrElse Not _cr_reconno.HasValue Then Return Nothing

            ' Loads on first read when __AutoLoad is set; otherwise reading before loadCr_Recon or
            ' setCr_Recon throws.
            If _Cr_Recon Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadCr_Recon()
                Else
                    Throw New Exception("Attempted to access Cr_Recon before calling loadCr_Recon [CR_RECON]")
                End If
            End If
            Return _Cr_Recon
        End Get
    End Property
    ''' <summary>
    ''' This is used to display the CR_RECONNO
    ''' </summary>
    ''' <value>NiceID for cr_reconno</value>
    ''' <returns>This returns a String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property cr_reconno_NiceID As String
        Get
            If Me.cr_reconno Is Nothing Then Return Nothing
            Return Me.cr_reconno.ToString
        End Get
    End Property


    ''' <summary>
    ''' [Lazy Loading Test] Test to see if the foreign key property for Cr_Recon has been initialised.
    ''' </summary>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Function isloadedCr_Recon() As Boolean
        ' True only while a Cr_Recon object is cached.
        If _Cr_Recon Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unload reference to Cr_Recon
    ''' </summary>
    ''' <remarks>this releases an reference to the loaded object</remarks>
    Public Sub unloadCr_Recon()
        ' Releases the cached object only; the link number is kept.
        _Cr_Recon = Nothing
    End Sub

    ''' <summary>
    ''' [Lazy Load Handler] Loads the Cr_Recon into the Cr_Recon property.
    ''' </summary>
    ''' <remarks>
    ''' Automatically called by Cr_Recon property, but can be called directly.    
    ''' '''Loads from Linked Database Object (ei DDR)
    ''' </remarks>
    Public Sub loadCr_Recon(Optional reload As Boolean = False, Optional cached As Boolean = false)
        Dim ddx As MelreDorContext = Me._ddx
        ' Without a context, auto-load mode returns silently and leaves _Cr_Recon as it was, so
        ' the getter may still return Nothing.
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
	            Return
	        else
	            throw new exception( "_ddx DataContext not set - loadCr_Recon" ) 
            End If
        End If

        If Not _cr_reconno.HasValue Then
            Me._Cr_Recon = Nothing
            Return  
        End If
        
        ' Same rule as the discount link: refetch only when reload is True and the cached key
        ' differs from cr_reconno.
        If Me._Cr_Recon IsNot Nothing Then
            If reload = False Then Exit Sub
            
            If Me._Cr_Recon IsNot Nothing AndAlso CType(Me._Cr_Recon, Cr_Recon).__primarykey = _cr_reconno Then Exit Sub
        End If
        
		' LoadCached or Load on the context supplies the record; a Nothing result is stored as is.
		IF cached then
        	Me._Cr_Recon = ddx.LoadCached(Of melredor.Supplier.Cr_Recon)( _cr_reconno )
        Else
        	Me._Cr_Recon = ddx.Load(Of melredor.Supplier.Cr_Recon)( _cr_reconno )
        End if     
    End Sub

    ''' <summary>
    ''' Sets the Cr_Recon to the supplied instance of Cr_Recon
    ''' </summary>
    ''' <remarks>
    ''' Used for Linq query results and sub-classing.
    ''' 
    ''' </remarks>
    Public Sub setCr_Recon(ob As melredor.Supplier.Cr_Recon)
        ' Starts from reference inequality with the cached object, or True when none is cached.
        Dim modified As Boolean
        If isloadedCr_Recon() Then
            modified = IIf(Me.Cr_Recon IsNot ob, True, False)
        Else
            modified = True
        End If

        ' Passing Nothing clears cr_reconno. With nothing cached and no number, that still raises
        ' a notification because modified started as True.
        Me._Cr_Recon = ob
        If ob is Nothing Then
            _cr_reconno = Nothing
        Else If _cr_reconno IsNot Nothing AndAlso _cr_reconno = ob.__primarykey Then
            modified = False
        Else
            ' The key is converted with Convert.ToInt32 and stored directly, with no existence
            ' check.
            _cr_reconno = Convert.ToInt32(CType(ob, Cr_Recon).__primarykey)
            modified = True
        End If

        If modified Then
            Me.PropertyHasChanged("cr_reconno")
        End If
    End Sub

    ''' <summary>
    ''' Link number for a Crmaster record, exposed through the Supplier property rather than a
    ''' property named after the type.
    ''' </summary>
    Dim _supplierno as Nullable(Of Integer)
    ''' <summary>
    ''' supplierno : 
    ''' </summary>
    ''' <value>serial</value>
    ''' <returns>This returns a Integer</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property supplierno As Nullable(Of Integer)
        Get
            Return _supplierno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim modified As Boolean = False

            ' Zero becomes Nothing, so 0 can never be stored as a supplier number.
            If value = 0 Then value = Nothing

            value = CType(Me.PropertyModify("supplierno", value), Nullable(Of Integer))

            If Not value.HasValue Then
                If _supplierno.HasValue = True Then
                    modified = True
                End If
            Else
                If Not value.Equals(_supplierno) Then
                    modified = True
                End If
            End If

            If modified Then
                ' Checks Crmaster and names CRMASTER in the message, under the same conditions as
                ' the other links.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) AndAlso Not _ddx.Exists(of melredor.Supplier.Crmaster)(value) Then
                    Throw New DatabaseNotFoundException( String.Format(  "CRMASTER #{0} Does Not Exist In Database [Cr_Rekon_Discount]" , value ) )
                End If

                ' Clears the cached Crmaster so Supplier reloads for the new number.
                Me._Supplier = Nothing
                _supplierno = value
                Me.PropertyHasChanged("supplierno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached Crmaster behind the Supplier property.
    ''' </summary>
    Dim _Supplier as melredor.Supplier.Crmaster = Nothing
    ''' <summary>
    ''' Crmaster : 
    ''' </summary>
    ''' <value>An Loaded Instance Of Crmaster</value>
    ''' <returns>This returns a Lazy Loaded instance of Crmaster</returns>
    ''' <remarks></remarks>
    <Newtonsoft.Json.JsonIgnore()> <Browsable(True)> <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Supplier() As melredor.Supplier.Crmaster
        Get
            ' No supplier number returns Nothing without loading anything.
            If _supplierno is Nothing OrElse Not _supplierno.HasValue Then Return Nothing

            ' Reading Supplier with nothing cached either auto-loads or throws, which tells the
            ' caller to call loadSupplier first.
            If _Supplier Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadSupplier()
                Else
                    Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                End If
            End If
            Return _Supplier
        End Get
    End Property
    ''' <summary>
    ''' This is used to display the SUPPLIERNO
    ''' </summary>
    ''' <value>NiceID for supplierno</value>
    ''' <returns>This returns a String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property supplierno_NiceID As String
        Get
            If Me.supplierno Is Nothing Then Return Nothing
            Return Me.supplierno.ToString
        End Get
    End Property


    ''' <summary>
    ''' [Lazy Loading Test] Test to see if the foreign key property for Supplier has been initialised.
    ''' </summary>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unload reference to Crmaster
    ''' </summary>
    ''' <remarks>this releases an reference to the loaded object</remarks>
    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub

    ''' <summary>
    ''' [Lazy Load Handler] Loads the Crmaster into the Supplier property.
    ''' </summary>
    ''' <remarks>
    ''' Automatically called by Supplier property, but can be called directly.    
    ''' '''Loads from Linked Database Object (ei DDR)
    ''' </remarks>
    Public Sub loadSupplier(Optional reload As Boolean = False, Optional cached As Boolean = false)
        Dim ddx As MelreDorContext = Me._ddx
        ' Missing context: quiet return under __AutoLoad, exception otherwise.
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
	            Return
	        else
	            throw new exception( "_ddx DataContext not set - loadSupplier" ) 
            End If
        End If

        If Not _supplierno.HasValue Then
            Me._Supplier = Nothing
            Return  
        End If
        
        ' A cached supplier is reused unless reload is True and its key no longer matches
        ' supplierno.
        If Me._Supplier IsNot Nothing Then
            If reload = False Then Exit Sub
            
            If Me._Supplier IsNot Nothing AndAlso CType(Me._Supplier, Crmaster).__primarykey = _supplierno Then Exit Sub
        End If
        
		IF cached then
        	Me._Supplier = ddx.LoadCached(Of melredor.Supplier.Crmaster)( _supplierno )
        Else
        	Me._Supplier = ddx.Load(Of melredor.Supplier.Crmaster)( _supplierno )
        End if     
    End Sub

    ''' <summary>
    ''' Sets the Supplier to the supplied instance of Crmaster
    ''' </summary>
    ''' <remarks>
    ''' Used for Linq query results and sub-classing.
    ''' 
    ''' </remarks>
    Public Sub setSupplier(ob As melredor.Supplier.Crmaster)
        ' Reference comparison against the cached Crmaster decides "modified" before the key check
        ' below can override it.
        Dim modified As Boolean
        If isloadedSupplier() Then
            modified = IIf(Me.Supplier IsNot ob, True, False)
        Else
            modified = True
        End If

        Me._Supplier = ob
        If ob is Nothing Then
            _supplierno = Nothing
        Else If _supplierno IsNot Nothing AndAlso _supplierno = ob.__primarykey Then
            modified = False
        Else
            _supplierno = Convert.ToInt32(CType(ob, Crmaster).__primarykey)
            modified = True
        End If

        If modified Then
            Me.PropertyHasChanged("supplierno")
        End If
    End Sub

    ''' <summary>
    ''' Link number for a Cr_Journal record, exposed as Supplierjrnl.
    ''' </summary>
    Dim _supplierjrnlno as Nullable(Of Integer)
    ''' <summary>
    ''' supplierjrnlno : 
    ''' </summary>
    ''' <value>serial</value>
    ''' <returns>This returns a Integer</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property supplierjrnlno As Nullable(Of Integer)
        Get
            Return _supplierjrnlno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim modified As Boolean = False

            ' Zero is stored as Nothing, as with the other link numbers.
            If value = 0 Then value = Nothing

            value = CType(Me.PropertyModify("supplierjrnlno", value), Nullable(Of Integer))

            If Not value.HasValue Then
                If _supplierjrnlno.HasValue = True Then
                    modified = True
                End If
            Else
                If Not value.Equals(_supplierjrnlno) Then
                    modified = True
                End If
            End If

            If modified Then
                ' Validates against Cr_Journal records before anything is written, so a failed
                ' check leaves the old link intact.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) AndAlso Not _ddx.Exists(of melredor.Supplier.Cr_Journal)(value) Then
                    Throw New DatabaseNotFoundException( String.Format(  "CR_JOURNAL #{0} Does Not Exist In Database [Cr_Rekon_Discount]" , value ) )
                End If

                ' Invalidates the cached journal object so it follows the new number.
                Me._Supplierjrnl = Nothing
                _supplierjrnlno = value
                Me.PropertyHasChanged("supplierjrnlno")
            End If
        End Set
    End Property

    Dim _Supplierjrnl as melredor.Supplier.Cr_Journal = Nothing
    ''' <summary>
    ''' Cr_Journal : 
    ''' </summary>
    ''' <value>An Loaded Instance Of Cr_Journal</value>
    ''' <returns>This returns a Lazy Loaded instance of Cr_Journal</returns>
    ''' <remarks></remarks>
    <Newtonsoft.Json.JsonIgnore()> <Browsable(True)> <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Supplierjrnl() As melredor.Supplier.Cr_Journal
        Get
            ' No journal number means Nothing is returned without loading.
            If _supplierjrnlno is Nothing OrElse Not _supplierjrnlno.HasValue Then Return Nothing

            ' Auto-loads when allowed; otherwise it throws until loadSupplierjrnl or
            ' setSupplierjrnl has run.
            If _Supplierjrnl Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadSupplierjrnl()
                Else
                    Throw New Exception("Attempted to access Supplierjrnl before calling loadSupplierjrnl [CR_JOURNAL]")
                End If
            End If
            Return _Supplierjrnl
        End Get
    End Property
    ''' <summary>
    ''' This is used to display the SUPPLIERJRNLNO
    ''' </summary>
    ''' <value>NiceID for supplierjrnlno</value>
    ''' <returns>This returns a String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property supplierjrnlno_NiceID As String
        Get
            If Me.supplierjrnlno Is Nothing Then Return Nothing
            Return Me.supplierjrnlno.ToString
        End Get
    End Property


    ''' <summary>
    ''' [Lazy Loading Test] Test to see if the foreign key property for Supplierjrnl has been initialised.
    ''' </summary>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Function isloadedSupplierjrnl() As Boolean
        If _Supplierjrnl Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unload reference to Cr_Journal
    ''' </summary>
    ''' <remarks>this releases an reference to the loaded object</remarks>
    Public Sub unloadSupplierjrnl()
        _Supplierjrnl = Nothing
    End Sub

    ''' <summary>
    ''' [Lazy Load Handler] Loads the Cr_Journal into the Supplierjrnl property.
    ''' </summary>
    ''' <remarks>
    ''' Automatically called by Supplierjrnl property, but can be called directly.    
    ''' '''Loads from Linked Database Object (ei DDR)
    ''' </remarks>
    Public Sub loadSupplierjrnl(Optional reload As Boolean = False, Optional cached As Boolean = false)
        Dim ddx As MelreDorContext = Me._ddx
        ' No context under __AutoLoad returns without loading; without __AutoLoad it throws.
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
	            Return
	        else
	            throw new exception( "_ddx DataContext not set - loadSupplierjrnl" ) 
            End If
        End If

        If Not _supplierjrnlno.HasValue Then
            Me._Supplierjrnl = Nothing
            Return  
        End If
        
        ' Keeps a cached journal unless reload is True and its key differs from supplierjrnlno.
        If Me._Supplierjrnl IsNot Nothing Then
            If reload = False Then Exit Sub
            
            If Me._Supplierjrnl IsNot Nothing AndAlso CType(Me._Supplierjrnl, Cr_Journal).__primarykey = _supplierjrnlno Then Exit Sub
        End If
        
		IF cached then
        	Me._Supplierjrnl = ddx.LoadCached(Of melredor.Supplier.Cr_Journal)( _supplierjrnlno )
        Else
        	Me._Supplierjrnl = ddx.Load(Of melredor.Supplier.Cr_Journal)( _supplierjrnlno )
        End if     
    End Sub

    ''' <summary>
    ''' Sets the Supplierjrnl to the supplied instance of Cr_Journal
    ''' </summary>
    ''' <remarks>
    ''' Used for Linq query results and sub-classing.
    ''' 
    ''' </remarks>
    Public Sub setSupplierjrnl(ob As melredor.Supplier.Cr_Journal)
        ' "modified" is taken from reference inequality, or True when nothing is cached.
        Dim modified As Boolean
        If isloadedSupplierjrnl() Then
            modified = IIf(Me.Supplierjrnl IsNot ob, True, False)
        Else
            modified = True
        End If

        Me._Supplierjrnl = ob
        ' Nothing clears the number; a matching key suppresses the notification; any other key is
        ' converted and stored, then notified.
        If ob is Nothing Then
            _supplierjrnlno = Nothing
        Else If _supplierjrnlno IsNot Nothing AndAlso _supplierjrnlno = ob.__primarykey Then
            modified = False
        Else
            _supplierjrnlno = Convert.ToInt32(CType(ob, Cr_Journal).__primarykey)
            modified = True
        End If

        If modified Then
            Me.PropertyHasChanged("supplierjrnlno")
        End If
    End Sub

    ''' <summary>
    ''' Text limited to 50 characters by the setter, but not by the dictionary or reader loaders.
    ''' </summary>
    Dim _description As String
    ''' <summary>
    ''' description : 
    ''' </summary>
    ''' <value>char(50)</value>
    ''' <returns>This returns a String</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim modified As Boolean = False

            ' A longer value is cut to 50 characters and always counts as modified, even if the
            ' cut text equals the stored text. For example, assigning the same 60-character string
            ' twice raises the notification both times.
            If value IsNot Nothing AndAlso value.Length > 50 Then value = value.Substring(0, 50) : modified = True

            ' Truncation happens before PropertyModify, so PropertyModify sees at most 50
            ' characters but may itself return something longer.
            value = CType(Me.PropertyModify("description", value), String)

            If value Is Nothing Then
                If _description IsNot Nothing Then
                    modified = True
                End If
            Else
                ' String.Equals is ordinal and case-sensitive, so changing only letter case counts
                ' as a change.
                If Not value.Equals(_description) Then
                    modified = True
                End If
            End If

            If modified Then
                _description = value
                Me.PropertyHasChanged("description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text limited to 255 characters by the setter, with the same truncate-then-modify rules as
    ''' description.
    ''' </summary>
    Dim _nota As String
    ''' <summary>
    ''' nota : 
    ''' </summary>
    ''' <value>varchar(255)</value>
    ''' <returns>This returns a String</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property nota As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim modified As Boolean = False

            ' Any value over 255 characters is cut and flagged as modified before the equality
            ' test runs.
            If value IsNot Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : modified = True

            value = CType(Me.PropertyModify("nota", value), String)

            ' A Nothing replacing a non-Nothing value counts as a change; an empty string and
            ' Nothing are treated as different.
            If value Is Nothing Then
                If _nota IsNot Nothing Then
                    modified = True
                End If
            Else
                If Not value.Equals(_nota) Then
                    modified = True
                End If
            End If

            If modified Then
                _nota = value
                Me.PropertyHasChanged("nota")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link number for a Glaccount record in the GL namespace.
    ''' </summary>
    Dim _glaccountno as Nullable(Of Integer)
    ''' <summary>
    ''' glaccountno : 
    ''' </summary>
    ''' <value>integer</value>
    ''' <returns>This returns a Integer</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property glaccountno As Nullable(Of Integer)
        Get
            Return _glaccountno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim modified As Boolean = False

            ' Zero becomes Nothing, so there is no way to store account number 0.
            If value = 0 Then value = Nothing

            value = CType(Me.PropertyModify("glaccountno", value), Nullable(Of Integer))

            If Not value.HasValue Then
                If _glaccountno.HasValue = True Then
                    modified = True
                End If
            Else
                If Not value.Equals(_glaccountno) Then
                    modified = True
                End If
            End If

            If modified Then
                ' Checks that the Glaccount exists under the same conditions as the supplier-side
                ' links.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) AndAlso Not _ddx.Exists(of melredor.GL.Glaccount)(value) Then
                    Throw New DatabaseNotFoundException( String.Format(  "GLACCOUNT #{0} Does Not Exist In Database [Cr_Rekon_Discount]" , value ) )
                End If

                ' Clears the cached Glaccount so the next read matches the new number.
                Me._Glaccount = Nothing
                _glaccountno = value
                Me.PropertyHasChanged("glaccountno")
            End If
        End Set
    End Property

    Dim _Glaccount as melredor.GL.Glaccount = Nothing
    ''' <summary>
    ''' Glaccount : 
    ''' </summary>
    ''' <value>An Loaded Instance Of Glaccount</value>
    ''' <returns>This returns a Lazy Loaded instance of Glaccount</returns>
    ''' <remarks></remarks>
    <IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Glaccount() As melredor.GL.Glaccount
        Get
            ' No account number returns Nothing without loading.
            If _glaccountno is Nothing OrElse Not _glaccountno.HasValue Then Return Nothing

            ' Loads on demand only under __AutoLoad; otherwise the caller must load or set the
            ' account first.
            If _Glaccount Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadGlaccount()
                Else
                    Throw New Exception("Attempted to access Glaccount before calling loadGlaccount [GLACCOUNT]")
                End If
            End If
            Return _Glaccount
        End Get
    End Property
    ''' <summary>
    ''' This is used to display the GLACCOUNTNO
    ''' </summary>
    ''' <value>NiceID for glaccountno</value>
    ''' <returns>This returns a String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property glaccountno_NiceID As String
        Get
            If Me.glaccountno Is Nothing Then Return Nothing
            Return Me.glaccountno.ToString
        End Get
    End Property


    ''' <summary>
    ''' [Lazy Loading Test] Test to see if the foreign key property for Glaccount has been initialised.
    ''' </summary>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Function isloadedGlaccount() As Boolean
        If _Glaccount Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unload reference to Glaccount
    ''' </summary>
    ''' <remarks>this releases an reference to the loaded object</remarks>
    Public Sub unloadGlaccount()
        _Glaccount = Nothing
    End Sub

    ''' <summary>
    ''' [Lazy Load Handler] Loads the Glaccount into the Glaccount property.
    ''' </summary>
    ''' <remarks>
    ''' Automatically called by Glaccount property, but can be called directly.    
    ''' '''Loads from Linked Database Object (ei DDR)
    ''' </remarks>
    Public Sub loadGlaccount(Optional reload As Boolean = False, Optional cached As Boolean = false)
        Dim ddx As MelreDorContext = Me._ddx
        ' With no context attached, auto-load mode silently leaves _Glaccount as it is.
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
	            Return
	        else
	            throw new exception( "_ddx DataContext not set - loadGlaccount" ) 
            End If
        End If

        If Not _glaccountno.HasValue Then
            Me._Glaccount = Nothing
            Return  
        End If
        
        ' A cached account is kept unless reload is True and its key differs from glaccountno.
        If Me._Glaccount IsNot Nothing Then
            If reload = False Then Exit Sub
            
            If Me._Glaccount IsNot Nothing AndAlso CType(Me._Glaccount, GL.Glaccount).__primarykey = _glaccountno Then Exit Sub
        End If
        
		IF cached then
        	Me._Glaccount = ddx.LoadCached(Of melredor.GL.Glaccount)( _glaccountno )
        Else
        	Me._Glaccount = ddx.Load(Of melredor.GL.Glaccount)( _glaccountno )
        End if     
    End Sub

    ''' <summary>
    ''' Sets the Glaccount to the supplied instance of Glaccount
    ''' </summary>
    ''' <remarks>
    ''' Used for Linq query results and sub-classing.
    ''' 
    ''' </remarks>
    Public Sub setGlaccount(ob As melredor.GL.Glaccount)
        ' Reference inequality with the cached account gives the initial "modified" value; with
        ' nothing cached it is True.
        Dim modified As Boolean
        If isloadedGlaccount() Then
            modified = IIf(Me.Glaccount IsNot ob, True, False)
        Else
            modified = True
        End If

        Me._Glaccount = ob
        ' Nothing clears the number; an equal key raises nothing; otherwise the key is converted
        ' with Convert.ToInt32 and a glaccountno change is reported.
        If ob is Nothing Then
            _glaccountno = Nothing
        Else If _glaccountno IsNot Nothing AndAlso _glaccountno = ob.__primarykey Then
            modified = False
        Else
            _glaccountno = Convert.ToInt32(CType(ob, GL.Glaccount).__primarykey)
            modified = True
        End If

        If modified Then
            Me.PropertyHasChanged("glaccountno")
        End If
    End Sub

    ''' <summary>
    ''' Decimal with no null state; loading DBNull stores 0.
    ''' </summary>
    Dim _discount_percentage As Decimal
    ''' <summary>
    ''' discount_percentage : 
    ''' </summary>
    ''' <value>numeric(7,2) default .00</value>
    ''' <returns>This returns a Decimal</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property discount_percentage As Decimal
        Get
            Return _discount_percentage
        End Get
        Set(ByVal value As Decimal)
            Dim modified As Boolean = False

            ' Values outside the bounds Main returns for precision 7, scale 2 are clamped to the
            ' nearest bound, but not while the context is loading, so loaded values pass through.
            ' Digits beyond two decimal places are not rounded here.
            If value > Main.MaxValuePrecisionScale(7,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading ) Then value = Main.MaxValuePrecisionScale(7,2)
            If value < Main.MinValuePrecisionScale(7,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading ) Then value = Main.MinValuePrecisionScale(7,2)

            value = CType(Me.PropertyModify("discount_percentage", value), Decimal)

            ' A clamped value that equals the stored value raises no notification.
            If _discount_percentage <> value Then
                modified = True
            End If

            If modified Then
                _discount_percentage = value
                Me.PropertyHasChanged("discount_percentage")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal with no null state, bounded by the precision 12, scale 2 limits from Main.
    ''' </summary>
    Dim _discount_amount As Decimal
    ''' <summary>
    ''' discount_amount : 
    ''' </summary>
    ''' <value>numeric(12,2) default .00</value>
    ''' <returns>This returns a Decimal</returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property discount_amount As Decimal
        Get
            Return _discount_amount
        End Get
        Set(ByVal value As Decimal)
            Dim modified As Boolean = False

            ' Clamping follows the same rules as discount_percentage: skipped during loading and
            ' never rounded.
            If value > Main.MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading ) Then value = Main.MaxValuePrecisionScale(12,2)
            If value < Main.MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading ) Then value = Main.MinValuePrecisionScale(12,2)

            value = CType(Me.PropertyModify("discount_amount", value), Decimal)

            ' Only a value that differs after clamping and PropertyModify raises the notification.
            If _discount_amount <> value Then
                modified = True
            End If

            If modified Then
                _discount_amount = value
                Me.PropertyHasChanged("discount_amount")
            End If
        End Set
    End Property

#End Region


#Region "Fields - table: CR_REKON_DISCOUNT"
    ''' <summary>
    ''' Maps accepted names to types, including the navigation names typed as their link numbers,
    ''' and passes the map to SanitizeDictionary with the input. It holds fifteen entries, so the
    ''' initial capacity of ten is exceeded.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim s As New Dictionary(Of String, Type)(10)
        s.Add("rekondiscountno", GetType(Integer))
        s.Add("crdiscountno", GetType(Nullable(Of Integer)))
        s.Add("Crdiscount", GetType(Nullable(Of Integer)))
        s.Add("cr_reconno", GetType(Nullable(Of Integer)))
        s.Add("Cr_Recon", GetType(Nullable(Of Integer)))
        s.Add("supplierno", GetType(Nullable(Of Integer)))
        s.Add("Supplier", GetType(Nullable(Of Integer)))
        s.Add("supplierjrnlno", GetType(Nullable(Of Integer)))
        s.Add("Supplierjrnl", GetType(Nullable(Of Integer)))
        s.Add("description", GetType(String))
        s.Add("nota", GetType(String))
        s.Add("glaccountno", GetType(Nullable(Of Integer)))
        s.Add("Glaccount", GetType(Nullable(Of Integer)))
        s.Add("discount_percentage", GetType(Decimal))
        s.Add("discount_amount", GetType(Decimal))
        Return s
    End Function

    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Builds a new map on every call, because _Fields is a function rather than a cached
        ' field.
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly, so PropertyModify, change notifications, existence checks,
    ''' zero-to-Nothing, truncation and clamping are all skipped. Missing keys leave fields
    ''' unchanged, and cached linked objects are not cleared, so they may no longer match their
    ''' numbers.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim obj As Object = Nothing
        If dict.TryGetValue("rekondiscountno", obj) Then
            ' DBNull becomes Nothing. For an Integer or Decimal field that stores 0; for nullable
            ' and string fields it stores Nothing.
            If obj Is DBNull.Value Then
                Me._rekondiscountno = Nothing
            Else
                Me._rekondiscountno = CType(obj, Integer)
            End If
        End If
        If dict.TryGetValue("crdiscountno", obj) Then
            If obj Is DBNull.Value Then
                Me._crdiscountno = Nothing
            Else
                ' A Nothing value, not DBNull, also converts to an empty Nullable here, so the
                ' output of _ToDictionary loads back correctly.
                Me._crdiscountno = CType(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("cr_reconno", obj) Then
            If obj Is DBNull.Value Then
                Me._cr_reconno = Nothing
            Else
                Me._cr_reconno = CType(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("supplierno", obj) Then
            If obj Is DBNull.Value Then
                Me._supplierno = Nothing
            Else
                Me._supplierno = CType(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("supplierjrnlno", obj) Then
            If obj Is DBNull.Value Then
                Me._supplierjrnlno = Nothing
            Else
                Me._supplierjrnlno = CType(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("description", obj) Then
            If obj Is DBNull.Value Then
                Me._description = Nothing
            Else
                Me._description = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("nota", obj) Then
            If obj Is DBNull.Value Then
                Me._nota = Nothing
            Else
                Me._nota = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("glaccountno", obj) Then
            If obj Is DBNull.Value Then
                Me._glaccountno = Nothing
            Else
                Me._glaccountno = CType(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("discount_percentage", obj) Then
            If obj Is DBNull.Value Then
                Me._discount_percentage = Nothing
            Else
                ' The decimal is stored without the range clamp the property setter applies.
                Me._discount_percentage = CType(obj, Decimal)
            End If
        End If
        If dict.TryGetValue("discount_amount", obj) Then
            If obj Is DBNull.Value Then
                Me._discount_amount = Nothing
            Else
                Me._discount_amount = CType(obj, Decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits only the ten column values keyed by column name, not the linked objects. An empty
    ''' Nullable boxes to Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim s As New Dictionary(Of String, Object)(10)
        s.Add("rekondiscountno",Me._rekondiscountno)
        s.Add("crdiscountno",Me._crdiscountno)
        s.Add("cr_reconno",Me._cr_reconno)
        s.Add("supplierno",Me._supplierno)
        s.Add("supplierjrnlno",Me._supplierjrnlno)
        s.Add("description",Me._description)
        s.Add("nota",Me._nota)
        s.Add("glaccountno",Me._glaccountno)
        s.Add("discount_percentage",Me._discount_percentage)
        s.Add("discount_amount",Me._discount_amount)
        Return s
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals; columns absent from it are skipped and keep
    ''' their current values. As with _FromDictionary, setters and cache clearing are bypassed.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Int32))
        Dim i As Integer = 0

        If colidx.TryGetValue("rekondiscountno", i) Then
            If reader.IsDBNull(i) Then
                Me._rekondiscountno = Nothing
            Else
                ' GetInt32 expects an integer column at that ordinal; a column of another type
                ' makes the reader throw.
                Me._rekondiscountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("crdiscountno", i) Then
            If reader.IsDBNull(i) Then
                Me._crdiscountno = Nothing
            Else
                Me._crdiscountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("cr_reconno", i) Then
            If reader.IsDBNull(i) Then
                Me._cr_reconno = Nothing
            Else
                Me._cr_reconno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("supplierno", i) Then
            If reader.IsDBNull(i) Then
                Me._supplierno = Nothing
            Else
                Me._supplierno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("supplierjrnlno", i) Then
            If reader.IsDBNull(i) Then
                Me._supplierjrnlno = Nothing
            Else
                Me._supplierjrnlno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                Me._description = Nothing
            Else
                ' Strings are stored without the 50 or 255 character truncation the setters apply.
                Me._description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                Me._nota = Nothing
            Else
                Me._nota = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("glaccountno", i) Then
            If reader.IsDBNull(i) Then
                Me._glaccountno = Nothing
            Else
                Me._glaccountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("discount_percentage", i) Then
            If reader.IsDBNull(i) Then
                Me._discount_percentage = Nothing
            Else
                ' Only the upper bound is enforced, with Math.Min; values below the minimum the
                ' setter would enforce are kept as read.
                Me._discount_percentage = Math.Min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(7,2))
            End If
        End If
        If colidx.TryGetValue("discount_amount", i) Then
            If reader.IsDBNull(i) Then
                Me._discount_amount = Nothing
            Else
                ' Caps at the precision 12, scale 2 maximum from Main and leaves smaller values,
                ' including large negatives, unchanged.
                Me._discount_amount = Math.Min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12,2))
            End If
        End If

    End Sub


#End Region

End Class

End Namespace
