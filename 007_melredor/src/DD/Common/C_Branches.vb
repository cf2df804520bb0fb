' Holds one C_BRANCHES row as a DDbase-derived object: every column is a property whose setter
' trims strings to a column limit, passes the value through PropertyModify, and calls
' PropertyHasChanged only when the stored value actually changes. Nine nullable foreign-key
' columns each come with a cached related object, plus load, unload, set and isloaded members that
' fetch it through the _ddx MelreDorContext, either on demand when __AutoLoad is on or only after
' an explicit load call when it is off. Rows enter through _FromSQLReader (reader plus
' column-ordinal map) or _FromDictionary, both of which write the backing fields directly and skip
' trimming, change notification and foreign-key checks. Rows leave through _ToDictionary, whose
' keys match _FromDictionary so that a round trip restores every column. _Fields lists the column
' names and types that _SanitizeDictionary hands to DDbase.SanitizeDictionary.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft
Imports Newtonsoft.Json
Namespace DD.Common
''' <summary>
''' Only members marked DataMember take part in data-contract serialization. Each related-object
''' property carries IgnoreDataMember and JsonIgnore, so a serialised branch carries the foreign-key
''' numbers but never the loaded related objects.
''' </summary>
<Serializable> <DataContract>  _
Public Class C_Branches
	Inherits DDbase
		
	
	''' <summary>
	''' All nine related-object caches start empty. The first read of City, Country, Province,
	''' Suburb, Useredit, Warehouse, Custom_Report_Header, Custom_Report_Footer or
	''' Regional_Warehouse therefore goes through its load method, or throws when __AutoLoad is off.
	''' Scalar fields keep their type defaults: 0 for branchno, serverno and pricelevel, and Nothing
	''' for strings, arrays and nullable values.
	''' </summary>
	Sub New()
                 _City = Nothing 
                 _Country = Nothing 
                 _Province = Nothing 
                 _Suburb = Nothing 
                 _Useredit = Nothing 
                 _Warehouse = Nothing 
                 _Custom_Report_Header = Nothing 
                 _Custom_Report_Footer = Nothing 
                 _Regional_Warehouse = Nothing 
    End Sub


	''' <summary>
	''' Returns the fixed table name C_BRANCHES. Together with __primarykey and __pkcolname below,
	''' all three overrides describe the row key as the branchno column.
	''' </summary>
	<IgnoreDataMember()> Public overrides ReadOnly Property __table() As String
		Get
			Return "C_BRANCHES"
		End Get		
	End Property
	
	''' <summary>
	''' Exposes branchno as an Object so that code working on DDbase can read and write the key
	''' without knowing it is an Integer.
	''' </summary>
	<IgnoreDataMember()> Public overrides Property __primarykey() As Object
		Get
			Return branchno
		End Get
		Set
			' Assignment goes through the branchno setter, so a key change gets the same
			' PropertyModify and PropertyHasChanged handling as a direct assignment. The Object
			' value is converted to Integer implicitly, and a value that cannot be converted
			' raises InvalidCastException.
			branchno = value
		End Set
	End Property
	
	<IgnoreDataMember()> Public overrides ReadOnly Property __pkcolname() As String
		Get
			' Must name the same column that __primarykey reads and writes; if either is changed
			' alone, the two no longer describe the same key.
			Return "branchno"
		End Get		
	End Property
	
	''' <summary>
	''' Gives the key as plain decimal text, for example 12 gives "12". Because branchno is a
	''' non-nullable Integer this never returns Nothing, and an unset key gives "0".
	''' </summary>
	Public ReadOnly Property branchno_NiceID() as string
		get
			Return branchno.ToString()
		end get
	End Property
	
	''' <summary>
	''' Row key column. Unlike the nullable foreign keys, 0 is stored as an ordinary value here and
	''' is not turned into Nothing.
	''' </summary>
	<DataMember()> Public Overridable Property branchno() As Integer		
		
        Get
		Return _branchno
        End Get
        Set(ByVal value As Integer)
			Dim dirty As Boolean = false				
			' PropertyModify receives the proposed value, and its return value is what gets
			' compared and stored. VB is case-insensitive, so Value and value are the same
			' parameter.
			Value = Me.PropertyModify("branchno", Value )
            ' Plain Integer comparison: assigning the number already held leaves dirty False, so
            ' no notification is raised.
            If _branchno <> value Then
				dirty = True
            End If            				
			
			If dirty Then
				_branchno = value
				Me.PropertyHasChanged("branchno")
			End If
            
    End Set
	End Property
	''' <summary>
	''' Backing field for the key. _FromDictionary and _FromSQLReader also write it directly,
	''' skipping the setter.
	''' </summary>
	Private _branchno as Integer	
	
	''' <summary>
	''' First line of address text, capped at 150 characters.
	''' </summary>
	<DataMember()> Public Overridable Property add1() As String		
		
        Get
		Return _add1
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			' The limit applies only to non-Nothing strings. Nothing passes straight on to
			' PropertyModify.
			if not value is nothing then
				if value.length > 150 then 
					' Keeps the first 150 characters: a 160-character value loses its last 10.
					value = value.substring(0, 150) 
					' Forcing dirty on any trimmed input makes PropertyHasChanged fire even when
					' the trimmed text equals what is already stored.
					dirty = True
				End If
			End If			
			' The length limit is applied before PropertyModify. Whatever PropertyModify returns
			' is stored without a second length check.
			Value = Me.PropertyModify("add1", Value )
            ' Nothing replacing a stored string counts as a change, and Nothing replacing Nothing
            ' does not.
            If value is nothing then 
				if not _add1 is nothing then dirty = True
			else
				' String.Equals is an ordinal, case-sensitive comparison. "Main Rd" replacing
				' "main rd" counts as a change, and so does an empty string replacing Nothing.
				if not value.Equals(_add1) then dirty = True
			End If            				
			
			' The field is written and the change announced together and only when dirty, so
			' assigning identical text again is silent.
			If dirty Then
				_add1 = value
				Me.PropertyHasChanged("add1")
			End If
            
    End Set
	End Property
	Private _add1 as String	
	
	''' <summary>
	''' Second address line, same 150-character limit and comparison rules as add1.
	''' </summary>
	<DataMember()> Public Overridable Property add2() As String		
		
        Get
		Return _add2
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 150 then 
					value = value.substring(0, 150) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("add2", Value )
            If value is nothing then 
				if not _add2 is nothing then dirty = True
			else
				if not value.Equals(_add2) then dirty = True
			End If            				
			
			If dirty Then
				_add2 = value
				Me.PropertyHasChanged("add2")
			End If
            
    End Set
	End Property
	Private _add2 as String	
	
	''' <summary>
	''' Third address line, also capped at 150 characters.
	''' </summary>
	<DataMember()> Public Overridable Property add3() As String		
		
        Get
		Return _add3
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 150 then 
					value = value.substring(0, 150) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("add3", Value )
            If value is nothing then 
				if not _add3 is nothing then dirty = True
			else
				if not value.Equals(_add3) then dirty = True
			End If            				
			
			If dirty Then
				_add3 = value
				Me.PropertyHasChanged("add3")
			End If
            
    End Set
	End Property
	Private _add3 as String	
	
	''' <summary>
	''' Capped at 20 characters: a 25-character value keeps its first 20.
	''' </summary>
	<DataMember()> Public Overridable Property boxno() As String		
		
        Get
		Return _boxno
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 20 then 
					value = value.substring(0, 20) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("boxno", Value )
            If value is nothing then 
				if not _boxno is nothing then dirty = True
			else
				if not value.Equals(_boxno) then dirty = True
			End If            				
			
			If dirty Then
				_boxno = value
				Me.PropertyHasChanged("boxno")
			End If
            
    End Set
	End Property
	Private _boxno as String	
	
	''' <summary>
	''' Capped at 200 characters. Trimming alone is enough to raise a change notification.
	''' </summary>
	<DataMember()> Public Overridable Property branch_name() As String		
		
        Get
		Return _branch_name
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 200 then 
					value = value.substring(0, 200) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("branch_name", Value )
            If value is nothing then 
				if not _branch_name is nothing then dirty = True
			else
				if not value.Equals(_branch_name) then dirty = True
			End If            				
			
			If dirty Then
				_branch_name = value
				Me.PropertyHasChanged("branch_name")
			End If
            
    End Set
	End Property
	Private _branch_name as String	
	
	''' <summary>
	''' Capped at 100 characters.
	''' </summary>
	<DataMember()> Public Overridable Property building() As String		
		
        Get
		Return _building
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 100 then 
					value = value.substring(0, 100) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("building", Value )
            If value is nothing then 
				if not _building is nothing then dirty = True
			else
				if not value.Equals(_building) then dirty = True
			End If            				
			
			If dirty Then
				_building = value
				Me.PropertyHasChanged("building")
			End If
            
    End Set
	End Property
	Private _building as String	
	
	''' <summary>
	''' Nullable foreign key to C_Town. It pairs with the cached City object through loadCity,
	''' setCity, unloadCity and isloadedCity.
	''' </summary>
	<DataMember()> Public Overridable Property cityno() As Nullable(Of Integer)	
		
        Get
        	Return _cityno
        End Get
        Set(ByVal value As Nullable(Of Integer))
        	' For a Nullable(Of Integer), value = 0 yields Nothing when value is Nothing, and If
        	' treats that as False. So only a real 0 is turned into Nothing, which makes 0 and
        	' Nothing both mean "no city".
        	If value = 0 Then value = nothing
			Dim dirty As Boolean = False
						
			' PropertyModify runs after the zero rule, so it sees Nothing rather than 0.
			value = Me.PropertyModify("cityno", Value )            
			
            ' Nothing replacing a number is a change. Nothing replacing Nothing is not.
            If Not value.HasValue Then
                If _cityno.HasValue Then dirty = True
            Else
                ' Nullable Equals compares the contained numbers: 5 replacing 5 stays clean, 5
                ' replacing 6 or Nothing is dirty.
                If Not value.Equals(_cityno) Then dirty = True
            End If
			
			
			If dirty Then
				' The existence check runs only when a context is attached, the new value is a
				' number, the context is not loading, and __checkForeignExists is set. AndAlso
				' keeps the Exists database call from running unless all earlier conditions hold.
				' Clearing the key is never checked.
				if not _ddx is nothing AndAlso value.HasValue andalso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Town)(value) Then
						' Thrown before any field is touched, so a rejected number leaves the old
						' key and any cached town in place.
						Throw New DatabaseNotFoundException(String.Format("C_TOWN #{0} Does Not Exist In Database [C_Branches]", value))
				End If
				' The cached town belongs to the old key. Clearing it makes the next City read
				' load the town for the new key instead of returning a stale object.
				_City = nothing
				_cityno = value				
				Me.PropertyHasChanged("cityno")
			End If
            
    	End Set
    End Property
	Private _cityno as Nullable(Of Integer) 
	''' <summary>
	''' Lazily loaded town for cityno. It is read-only, and the object is replaced through setCity
	''' or by assigning cityno.
	''' </summary>
	<IgnoreDataMember()> <Browsable(True)> <JsonIgnore()> Public Overridable ReadOnly Property City() As Global.melredor.Common.C_Town			
		Get
			' Without a key there is nothing to load, so Nothing is returned without touching the
			' context.
			If not _cityno.HasValue Then Return nothing									
			If _City is nothing Then 			

				'AutoLoad off?
				If Me.__AutoLoad Then
					' With __AutoLoad on, loadCity fills the cache. If no context is attached it
					' returns quietly, so this getter then returns Nothing even though cityno
					' holds a number.
					loadCity					
				else
					' With __AutoLoad off, callers must call loadCity before reading City, or they
					' get this exception.
					Throw New Exception("Attempted to access City before calling loadCity [C_TOWN]")
				End If
								
			End if
			' The cached object is returned without comparing its key to _cityno. The cityno
			' setter and setCity keep the two in step, but _FromDictionary and _FromSQLReader
			' change _cityno without clearing the cache.
			Return _City
		End Get
		
    End Property
	''' <summary>
	''' Cache for City. Nothing means either not yet loaded or no key.
	''' </summary>
	Private _City as Global.melredor.Common.C_Town 
	''' <summary>
	''' Text form of cityno, for example 31 gives "31", or Nothing when no city is set.
	''' </summary>
	Public ReadOnly Property cityno_NiceID() as string
		get
			If not cityno.HasValue Then Return nothing
			Return cityno.ToString()
		end get
	End Property
	''' <summary>
	''' Reports whether a town is cached without loading or throwing, unlike reading City.
	''' </summary>
	Public Function isloadedCity() as Boolean
		If _City is Nothing Then Return False
		Return True
	End Function
	''' <summary>
	''' Drops only the cached object and keeps cityno, so the next City read reloads it or throws,
	''' depending on __AutoLoad.
	''' </summary>
	Public Sub unloadCity()
		_City = Nothing
	End Sub
	''' <summary>
	''' reload forces a fetch even when a matching town is cached. cached chooses ddx.LoadCached
	''' over ddx.Load for the fetch.
	''' </summary>
	Public Sub loadCity(Optional reload As Boolean = false, Optional cached as Boolean = false)
	
		Dim ddx As MelreDorContext = _ddx
		If ddx is nothing then
			' Under __AutoLoad a missing context is tolerated and nothing is loaded. Without
			' __AutoLoad it is an error.
			If Me.__AutoLoad Then Return		
			Throw New System.Exception ("_ddx DataContext not set - loadCity")
		End If
	
		' No key: clear any leftover cache and jump to the shared exit.
		If Not _cityno.HasValue Then
			_City = Nothing
			GoTo A
		End If
		' A cached town is reused when reload is False and its key still matches.
		If _City IsNot Nothing AndAlso Not reload Then
			' A cached town with another key is stale: for example, cache holds town 4 while
			' _cityno is 9, so control jumps to the fetch for 9.
			If _City IsNot Nothing AndAlso _City.__primarykey <> _cityno  Then
				GoTo B	
			End If
			GoTo A
		End If
B:
		' Reached either from the stale-cache jump or directly when nothing is cached or reload is
		' True.
		If cached Then
			_City = ddx.LoadCached(Of Global.melredor.Common.C_Town)(_cityno)
		Else
			_City = ddx.Load(Of Global.melredor.Common.C_Town)(_cityno)
		End If
			
' Shared exit for every path.
A:
	End Sub
	''' <summary>
	''' Sets the town object and its key together, bypassing the cityno setter. There is no
	''' PropertyModify call, no zero-to-Nothing rule and no existence check.
	''' </summary>
	Public Sub setCity(ob As Global.melredor.Common.C_Town)
		Dim dirty As Boolean
		
		' Provisional dirty flag: true when nothing was cached or a different instance was cached.
		' Reading City here is safe because isloadedCity already confirmed the cache is filled.
		If isloadedCity Then
			If Not City Is ob Then dirty = True
		Else
			dirty = True
		End If
        
		' The cache is replaced before the key is updated, so both agree afterwards, including
		' when ob is Nothing.
		_City = ob
		' Passing Nothing clears the key. dirty keeps its provisional value, so clearing an
		' unloaded town raises a notification even if cityno was already Nothing.
		If ob is Nothing Then
			_cityno = Nothing		
		Else
			' When the key already equals ob's key, no notification is raised even if a different
			' instance was passed. Only key changes count: _cityno 7 with an ob whose key is 7
			' stays silent.
			If _cityno.HasValue AndAlso _cityno = ob.__primarykey Then
				dirty = false
			Else
				' Convert.ToInt32 turns the Object key into a number. A key of Nothing becomes 0
				' and is stored as 0, because the setter's zero rule is not applied here.
				_cityno = Convert.ToInt32(ob.__primarykey)			       	
				dirty = True
			End If
		End If
			
		' The notification names the key property "cityno", not "City", matching what the cityno
		' setter raises.
		If dirty Then
			Me.PropertyHasChanged("cityno")
		End If
	End Sub
	
	''' <summary>
	''' Capped at 15 characters: a 20-character value keeps its first 15.
	''' </summary>
	<DataMember()> Public Overridable Property companyreg() As String		
		
        Get
		Return _companyreg
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 15 then 
					value = value.substring(0, 15) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("companyreg", Value )
            If value is nothing then 
				if not _companyreg is nothing then dirty = True
			else
				if not value.Equals(_companyreg) then dirty = True
			End If            				
			
			If dirty Then
				_companyreg = value
				Me.PropertyHasChanged("companyreg")
			End If
            
    End Set
	End Property
	Private _companyreg as String	
	
	''' <summary>
	''' Nullable foreign key to C_Country, built the same way as cityno. Assigning 0 stores Nothing.
	''' Assigning 27 while checks are enabled and no country 27 exists throws before anything
	''' changes.
	''' </summary>
	<DataMember()> Public Overridable Property countryno() As Nullable(Of Integer)	
		
        Get
        	Return _countryno
        End Get
        Set(ByVal value As Nullable(Of Integer))
        	If value = 0 Then value = nothing
			Dim dirty As Boolean = False
						
			value = Me.PropertyModify("countryno", Value )            
			
            If Not value.HasValue Then
                If _countryno.HasValue Then dirty = True
            Else
                If Not value.Equals(_countryno) Then dirty = True
            End If
			
			
			If dirty Then
				' Same gated Exists check as for cities: skipped while the context is loading,
				' when __checkForeignExists is off, or when no context is attached.
				if not _ddx is nothing AndAlso value.HasValue andalso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Country)(value) Then
						Throw New DatabaseNotFoundException(String.Format("C_COUNTRY #{0} Does Not Exist In Database [C_Branches]", value))
				End If
				' Discards the country cached for the previous key so the next Country read
				' fetches the new one.
				_Country = nothing
				_countryno = value				
				Me.PropertyHasChanged("countryno")
			End If
            
    	End Set
    End Property
	Private _countryno as Nullable(Of Integer) 
	''' <summary>
	''' Lazily loaded country for countryno. It returns Nothing when there is no key and throws when
	''' __AutoLoad is off and loadCountry has not run.
	''' </summary>
	<IgnoreDataMember()><JsonIgnore()><Browsable(True)> Public Overridable ReadOnly Property Country() As Global.melredor.Common.C_Country			
		Get
			If not _countryno.HasValue Then Return nothing									
			If _Country is nothing Then 			

				'AutoLoad off?
				If Me.__AutoLoad Then
					loadCountry					
				else
					Throw New Exception("Attempted to access Country before calling loadCountry [C_COUNTRY]")
				End If
								
			End if
			' Returned as cached without re-checking its key against _countryno.
			Return _Country
		End Get
		
    End Property
	Private _Country as Global.melredor.Common.C_Country 
	Public ReadOnly Property countryno_NiceID() as string
		get
			If not countryno.HasValue Then Return nothing
			Return countryno.ToString()
		end get
	End Property
	''' <summary>
	''' Checks the cache only, with no load and no exception.
	''' </summary>
	Public Function isloadedCountry() as Boolean
		If _Country is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadCountry()
		_Country = Nothing
	End Sub
	''' <summary>
	''' Same flow as loadCity: no key clears the cache, a cached country with a matching key is kept
	''' unless reload is True, and otherwise it is fetched through LoadCached or Load.
	''' </summary>
	Public Sub loadCountry(Optional reload As Boolean = false, Optional cached as Boolean = false)
	
		Dim ddx As MelreDorContext = _ddx
		If ddx is nothing then
			If Me.__AutoLoad Then Return		
			Throw New System.Exception ("_ddx DataContext not set - loadCountry")
		End If
	
		If Not _countryno.HasValue Then
			_Country = Nothing
			GoTo A
		End If
		If _Country IsNot Nothing AndAlso Not reload Then
			' Mismatched key: the cached country is stale and gets refetched even though reload is
			' False.
			If _Country IsNot Nothing AndAlso _Country.__primarykey <> _countryno  Then
				GoTo B	
			End If
			GoTo A
		End If
B:
		If cached Then
			_Country = ddx.LoadCached(Of Global.melredor.Common.C_Country)(_countryno)
		Else
			_Country = ddx.Load(Of Global.melredor.Common.C_Country)(_countryno)
		End If
			
A:
	End Sub
	''' <summary>
	''' Sets the country object and its key together without the countryno setter's zero rule or
	''' existence check.
	''' </summary>
	Public Sub setCountry(ob As Global.melredor.Common.C_Country)
		Dim dirty As Boolean
		
		If isloadedCountry Then
			If Not Country Is ob Then dirty = True
		Else
			dirty = True
		End If
        
		_Country = ob
		If ob is Nothing Then
			_countryno = Nothing		
		Else
			' An object carrying the same key as the one stored raises no notification, even if it
			' is a different instance.
			If _countryno.HasValue AndAlso _countryno = ob.__primarykey Then
				dirty = false
			Else
				_countryno = Convert.ToInt32(ob.__primarykey)			       	
				dirty = True
			End If
		End If
			
		If dirty Then
			Me.PropertyHasChanged("countryno")
		End If
	End Sub
	
	''' <summary>
	''' Free-text column capped at 80 characters.
	''' </summary>
	<DataMember()> Public Overridable Property custom1() As String		
		
        Get
		Return _custom1
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 80 then 
					value = value.substring(0, 80) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("custom1", Value )
            If value is nothing then 
				if not _custom1 is nothing then dirty = True
			else
				if not value.Equals(_custom1) then dirty = True
			End If            				
			
			If dirty Then
				_custom1 = value
				Me.PropertyHasChanged("custom1")
			End If
            
    End Set
	End Property
	Private _custom1 as String	
	
	''' <summary>
	''' Capped at 80 characters, like custom1.
	''' </summary>
	<DataMember()> Public Overridable Property custom2() As String		
		
        Get
		Return _custom2
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 80 then 
					value = value.substring(0, 80) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("custom2", Value )
            If value is nothing then 
				if not _custom2 is nothing then dirty = True
			else
				if not value.Equals(_custom2) then dirty = True
			End If            				
			
			If dirty Then
				_custom2 = value
				Me.PropertyHasChanged("custom2")
			End If
            
    End Set
	End Property
	Private _custom2 as String	
	
	''' <summary>
	''' Capped at 80 characters, like custom1 and custom2.
	''' </summary>
	<DataMember()> Public Overridable Property custom3() As String		
		
        Get
		Return _custom3
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 80 then 
					value = value.substring(0, 80) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("custom3", Value )
            If value is nothing then 
				if not _custom3 is nothing then dirty = True
			else
				if not value.Equals(_custom3) then dirty = True
			End If            				
			
			If dirty Then
				_custom3 = value
				Me.PropertyHasChanged("custom3")
			End If
            
    End Set
	End Property
	Private _custom3 as String	
	
	''' <summary>
	''' Nullable date with no range or zero rule. Any date, or Nothing, is accepted after
	''' PropertyModify.
	''' </summary>
	<DataMember()> Public Overridable Property editdate() As Nullable(Of Date)	
		
        Get
        	Return _editdate
        End Get
        Set(ByVal value As Nullable(Of Date))
        	
			Dim dirty As Boolean = False						
			value = Me.PropertyModify("editdate", Value )            			
            If Not value.HasValue Then
                If _editdate.HasValue Then dirty = True
            Else
                ' Nullable(Of Date) Equals compares the full value including time of day, so
                ' 10:00:00 replaced by 10:00:01 counts as a change.
                If Not value.Equals(_editdate) Then dirty = True
            End If
						
			If dirty Then								
				_editdate = value				
				Me.PropertyHasChanged("editdate")
			End If
            
    	End Set
    End Property
	Private _editdate as Nullable(Of Date) 
	''' <summary>
	''' Capped at 200 characters. The text is stored as given, with no address-format check.
	''' </summary>
	<DataMember()> Public Overridable Property emailaccounts() As String		
		
        Get
		Return _emailaccounts
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 200 then 
					value = value.substring(0, 200) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("emailaccounts", Value )
            If value is nothing then 
				if not _emailaccounts is nothing then dirty = True
			else
				if not value.Equals(_emailaccounts) then dirty = True
			End If            				
			
			If dirty Then
				_emailaccounts = value
				Me.PropertyHasChanged("emailaccounts")
			End If
            
    End Set
	End Property
	Private _emailaccounts as String	
	
	''' <summary>
	''' Capped at 200 characters.
	''' </summary>
	<DataMember()> Public Overridable Property emailgeneral() As String		
		
        Get
		Return _emailgeneral
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 200 then 
					value = value.substring(0, 200) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("emailgeneral", Value )
            If value is nothing then 
				if not _emailgeneral is nothing then dirty = True
			else
				if not value.Equals(_emailgeneral) then dirty = True
			End If            				
			
			If dirty Then
				_emailgeneral = value
				Me.PropertyHasChanged("emailgeneral")
			End If
            
    End Set
	End Property
	Private _emailgeneral as String	
	
	''' <summary>
	''' Capped at 200 characters.
	''' </summary>
	<DataMember()> Public Overridable Property emailsales() As String		
		
        Get
		Return _emailsales
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 200 then 
					value = value.substring(0, 200) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("emailsales", Value )
            If value is nothing then 
				if not _emailsales is nothing then dirty = True
			else
				if not value.Equals(_emailsales) then dirty = True
			End If            				
			
			If dirty Then
				_emailsales = value
				Me.PropertyHasChanged("emailsales")
			End If
            
    End Set
	End Property
	Private _emailsales as String	
	
	''' <summary>
	''' Capped at 200 characters.
	''' </summary>
	<DataMember()> Public Overridable Property emailsupport() As String		
		
        Get
		Return _emailsupport
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 200 then 
					value = value.substring(0, 200) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("emailsupport", Value )
            If value is nothing then 
				if not _emailsupport is nothing then dirty = True
			else
				if not value.Equals(_emailsupport) then dirty = True
			End If            				
			
			If dirty Then
				_emailsupport = value
				Me.PropertyHasChanged("emailsupport")
			End If
            
    End Set
	End Property
	Private _emailsupport as String	
	
	''' <summary>
	''' Capped at 100 characters.
	''' </summary>
	<DataMember()> Public Overridable Property fax() As String		
		
        Get
		Return _fax
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 100 then 
					value = value.substring(0, 100) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("fax", Value )
            If value is nothing then 
				if not _fax is nothing then dirty = True
			else
				if not value.Equals(_fax) then dirty = True
			End If            				
			
			If dirty Then
				_fax = value
				Me.PropertyHasChanged("fax")
			End If
            
    End Set
	End Property
	Private _fax as String	
	
	''' <summary>
	''' Nullable date, same change test as editdate. The setter does not compare it with
	''' fiscalstart, so any ordering between the two is left to callers.
	''' </summary>
	<DataMember()> Public Overridable Property fiscalend() As Nullable(Of Date)	
		
        Get
        	Return _fiscalend
        End Get
        Set(ByVal value As Nullable(Of Date))
        	
			Dim dirty As Boolean = False						
			value = Me.PropertyModify("fiscalend", Value )            			
            If Not value.HasValue Then
                If _fiscalend.HasValue Then dirty = True
            Else
                If Not value.Equals(_fiscalend) Then dirty = True
            End If
						
			If dirty Then								
				_fiscalend = value				
				Me.PropertyHasChanged("fiscalend")
			End If
            
    	End Set
    End Property
	Private _fiscalend as Nullable(Of Date) 
	''' <summary>
	''' Nullable date, independent of fiscalend, with the same exact-value change test.
	''' </summary>
	<DataMember()> Public Overridable Property fiscalstart() As Nullable(Of Date)	
		
        Get
        	Return _fiscalstart
        End Get
        Set(ByVal value As Nullable(Of Date))
        	
			Dim dirty As Boolean = False						
			value = Me.PropertyModify("fiscalstart", Value )            			
            If Not value.HasValue Then
                If _fiscalstart.HasValue Then dirty = True
            Else
                If Not value.Equals(_fiscalstart) Then dirty = True
            End If
						
			If dirty Then								
				_fiscalstart = value				
				Me.PropertyHasChanged("fiscalstart")
			End If
            
    	End Set
    End Property
	Private _fiscalstart as Nullable(Of Date) 
	''' <summary>
	''' Stored as text capped at 16 characters, with no numeric parsing: a 20-character coordinate
	''' string keeps its first 16 characters.
	''' </summary>
	<DataMember()> Public Overridable Property gpslat() As String		
		
        Get
		Return _gpslat
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 16 then 
					value = value.substring(0, 16) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("gpslat", Value )
            If value is nothing then 
				if not _gpslat is nothing then dirty = True
			else
				if not value.Equals(_gpslat) then dirty = True
			End If            				
			
			If dirty Then
				_gpslat = value
				Me.PropertyHasChanged("gpslat")
			End If
            
    End Set
	End Property
	Private _gpslat as String	
	
	''' <summary>
	''' Text capped at 16 characters, handled the same way as gpslat.
	''' </summary>
	<DataMember()> Public Overridable Property gpslong() As String		
		
        Get
		Return _gpslong
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 16 then 
					value = value.substring(0, 16) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("gpslong", Value )
            If value is nothing then 
				if not _gpslong is nothing then dirty = True
			else
				if not value.Equals(_gpslong) then dirty = True
			End If            				
			
			If dirty Then
				_gpslong = value
				Me.PropertyHasChanged("gpslong")
			End If
            
    End Set
	End Property
	Private _gpslong as String	
	
	''' <summary>
	''' Binary column with no size limit.
	''' </summary>
	<DataMember()> Public Overridable Property logo() As Byte()		
		
        Get
		Return _logo
        End Get
        Set(ByVal value As Byte())
			Dim dirty As Boolean = false
			
			Value = Me.PropertyModify("logo", Value )
			' Arrays are not compared at all. Every assignment, including the same array again or
			' Nothing over Nothing, raises PropertyHasChanged.
			dirty = True 'treat as always dirty
			
			If dirty Then
				' Stores the array reference it is given. Later writes into that array by the
				' caller show up through logo without any notification.
				_logo = value
				Me.PropertyHasChanged("logo")
			End If
            
    End Set
	End Property
	Private _logo as Byte()	
	
	''' <summary>
	''' Binary column handled like logo: no limit, and every assignment counts as a change.
	''' </summary>
	<DataMember()> Public Overridable Property report_header_image() As Byte()		
		
        Get
		Return _report_header_image
        End Get
        Set(ByVal value As Byte())
			Dim dirty As Boolean = false
			
			Value = Me.PropertyModify("report_header_image", Value )
			dirty = True 'treat as always dirty
			
			If dirty Then
				_report_header_image = value
				Me.PropertyHasChanged("report_header_image")
			End If
            
    End Set
	End Property
	Private _report_header_image as Byte()	
	
	''' <summary>
	''' Binary column, always treated as changed on assignment.
	''' </summary>
	<DataMember()> Public Overridable Property report_header_slip_image() As Byte()		
		
        Get
		Return _report_header_slip_image
        End Get
        Set(ByVal value As Byte())
			Dim dirty As Boolean = false
			
			Value = Me.PropertyModify("report_header_slip_image", Value )
			dirty = True 'treat as always dirty
			
			If dirty Then
				_report_header_slip_image = value
				Me.PropertyHasChanged("report_header_slip_image")
			End If
            
    End Set
	End Property
	Private _report_header_slip_image as Byte()	
	
	''' <summary>
	''' Nullable foreign key to C_Province with the same zero-to-Nothing rule and gated existence
	''' check as cityno.
	''' </summary>
	<DataMember()> Public Overridable Property provinceno() As Nullable(Of Integer)	
		
        Get
        	Return _provinceno
        End Get
        Set(ByVal value As Nullable(Of Integer))
        	If value = 0 Then value = nothing
			Dim dirty As Boolean = False
						
			value = Me.PropertyModify("provinceno", Value )            
			
            If Not value.HasValue Then
                If _provinceno.HasValue Then dirty = True
            Else
                If Not value.Equals(_provinceno) Then dirty = True
            End If
			
			
			If dirty Then
				if not _ddx is nothing AndAlso value.HasValue andalso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Province)(value) Then
						Throw New DatabaseNotFoundException(String.Format("C_PROVINCE #{0} Does Not Exist In Database [C_Branches]", value))
				End If
				' The cached province belonged to the old key, so it is dropped here.
				_Province = nothing
				_provinceno = value				
				Me.PropertyHasChanged("provinceno")
			End If
            
    	End Set
    End Property
	Private _provinceno as Nullable(Of Integer) 
	''' <summary>
	''' Lazily loaded province. With __AutoLoad on and no context attached, it returns Nothing even
	''' though provinceno holds a number.
	''' </summary>
	<IgnoreDataMember()><JsonIgnore()><Browsable(True)> Public Overridable ReadOnly Property Province() As Global.melredor.Common.C_Province			
		Get
			If not _provinceno.HasValue Then Return nothing									
			If _Province is nothing Then 			

				'AutoLoad off?
				If Me.__AutoLoad Then
					loadProvince					
				else
					Throw New Exception("Attempted to access Province before calling loadProvince [C_PROVINCE]")
				End If
								
			End if
			Return _Province
		End Get
		
    End Property
	Private _Province as Global.melredor.Common.C_Province 
	Public ReadOnly Property provinceno_NiceID() as string
		get
			If not provinceno.HasValue Then Return nothing
			Return provinceno.ToString()
		end get
	End Property
	Public Function isloadedProvince() as Boolean
		If _Province is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadProvince()
		_Province = Nothing
	End Sub
	''' <summary>
	''' Fetches or reuses the province for provinceno. Passing reload True always refetches, and
	''' cached True uses LoadCached.
	''' </summary>
	Public Sub loadProvince(Optional reload As Boolean = false, Optional cached as Boolean = false)
	
		Dim ddx As MelreDorContext = _ddx
		If ddx is nothing then
			If Me.__AutoLoad Then Return		
			Throw New System.Exception ("_ddx DataContext not set - loadProvince")
		End If
	
		If Not _provinceno.HasValue Then
			_Province = Nothing
			GoTo A
		End If
		If _Province IsNot Nothing AndAlso Not reload Then
			If _Province IsNot Nothing AndAlso _Province.__primarykey <> _provinceno  Then
				GoTo B	
			End If
			GoTo A
		End If
B:
		If cached Then
			_Province = ddx.LoadCached(Of Global.melredor.Common.C_Province)(_provinceno)
		Else
			_Province = ddx.Load(Of Global.melredor.Common.C_Province)(_provinceno)
		End If
			
A:
	End Sub
	''' <summary>
	''' Replaces the province object and key directly. The change notification is named "provinceno"
	''' and fires only when the key actually changes or nothing was cached before.
	''' </summary>
	Public Sub setProvince(ob As Global.melredor.Common.C_Province)
		Dim dirty As Boolean
		
		If isloadedProvince Then
			If Not Province Is ob Then dirty = True
		Else
			dirty = True
		End If
        
		_Province = ob
		If ob is Nothing Then
			_provinceno = Nothing		
		Else
			If _provinceno.HasValue AndAlso _provinceno = ob.__primarykey Then
				dirty = false
			Else
				_provinceno = Convert.ToInt32(ob.__primarykey)			       	
				dirty = True
			End If
		End If
			
		If dirty Then
			Me.PropertyHasChanged("provinceno")
		End If
	End Sub
	
	''' <summary>
	''' Capped at 255 characters: a 300-character value keeps its first 255.
	''' </summary>
	<DataMember()> Public Overridable Property registeredname() As String		
		
        Get
		Return _registeredname
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 255 then 
					value = value.substring(0, 255) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("registeredname", Value )
            If value is nothing then 
				if not _registeredname is nothing then dirty = True
			else
				if not value.Equals(_registeredname) then dirty = True
			End If            				
			
			If dirty Then
				_registeredname = value
				Me.PropertyHasChanged("registeredname")
			End If
            
    End Set
	End Property
	Private _registeredname as String	
	
	''' <summary>
	''' Capped at 15 characters.
	''' </summary>
	<DataMember()> Public Overridable Property sdl() As String		
		
        Get
		Return _sdl
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 15 then 
					value = value.substring(0, 15) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("sdl", Value )
            If value is nothing then 
				if not _sdl is nothing then dirty = True
			else
				if not value.Equals(_sdl) then dirty = True
			End If            				
			
			If dirty Then
				_sdl = value
				Me.PropertyHasChanged("sdl")
			End If
            
    End Set
	End Property
	Private _sdl as String	
	
	''' <summary>
	''' Plain Integer with no range or zero rule, so 0 is stored as 0.
	''' </summary>
	<DataMember()> Public Overridable Property serverno() As Integer		
		
        Get
		Return _serverno
        End Get
        Set(ByVal value As Integer)
			Dim dirty As Boolean = false				
			Value = Me.PropertyModify("serverno", Value )
            If _serverno <> value Then
				dirty = True
            End If            				
			
			If dirty Then
				_serverno = value
				Me.PropertyHasChanged("serverno")
			End If
            
    End Set
	End Property
	Private _serverno as Integer	
	
	''' <summary>
	''' Nullable foreign key to C_Suburb, following the same rules as cityno: 0 becomes Nothing, the
	''' existence check is gated, and the cache is cleared on change.
	''' </summary>
	<DataMember()> Public Overridable Property suburbno() As Nullable(Of Integer)	
		
        Get
        	Return _suburbno
        End Get
        Set(ByVal value As Nullable(Of Integer))
        	If value = 0 Then value = nothing
			Dim dirty As Boolean = False
						
			value = Me.PropertyModify("suburbno", Value )            
			
            If Not value.HasValue Then
                If _suburbno.HasValue Then dirty = True
            Else
                If Not value.Equals(_suburbno) Then dirty = True
            End If
			
			
			If dirty Then
				if not _ddx is nothing AndAlso value.HasValue andalso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Suburb)(value) Then
						Throw New DatabaseNotFoundException(String.Format("C_SUBURB #{0} Does Not Exist In Database [C_Branches]", value))
				End If
				_Suburb = nothing
				_suburbno = value				
				Me.PropertyHasChanged("suburbno")
			End If
            
    	End Set
    End Property
	Private _suburbno as Nullable(Of Integer) 
	''' <summary>
	''' Lazily loaded suburb. Reading it with __AutoLoad off before loadSuburb has run throws.
	''' </summary>
	<JsonIgnore()><IgnoreDataMember()><Browsable(True)> Public Overridable ReadOnly Property Suburb() As Global.melredor.Common.C_Suburb			
		Get
			If not _suburbno.HasValue Then Return nothing									
			If _Suburb is nothing Then 			

				'AutoLoad off?
				If Me.__AutoLoad Then
					loadSuburb					
				else
					Throw New Exception("Attempted to access Suburb before calling loadSuburb [C_SUBURB]")
				End If
								
			End if
			Return _Suburb
		End Get
		
    End Property
	Private _Suburb as Global.melredor.Common.C_Suburb 
	Public ReadOnly Property suburbno_NiceID() as string
		get
			If not suburbno.HasValue Then Return nothing
			Return suburbno.ToString()
		end get
	End Property
	Public Function isloadedSuburb() as Boolean
		If _Suburb is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadSuburb()
		_Suburb = Nothing
	End Sub
	''' <summary>
	''' Same flow as loadCity. A cached suburb whose key differs from _suburbno is refetched even
	''' when reload is False.
	''' </summary>
	Public Sub loadSuburb(Optional reload As Boolean = false, Optional cached as Boolean = false)
	
		Dim ddx As MelreDorContext = _ddx
		If ddx is nothing then
			If Me.__AutoLoad Then Return		
			Throw New System.Exception ("_ddx DataContext not set - loadSuburb")
		End If
	
		If Not _suburbno.HasValue Then
			_Suburb = Nothing
			GoTo A
		End If
		If _Suburb IsNot Nothing AndAlso Not reload Then
			If _Suburb IsNot Nothing AndAlso _Suburb.__primarykey <> _suburbno  Then
				GoTo B	
			End If
			GoTo A
		End If
B:
		If cached Then
			_Suburb = ddx.LoadCached(Of Global.melredor.Common.C_Suburb)(_suburbno)
		Else
			_Suburb = ddx.Load(Of Global.melredor.Common.C_Suburb)(_suburbno)
		End If
			
A:
	End Sub
	''' <summary>
	''' Sets the suburb object and key together. A Nothing object clears suburbno.
	''' </summary>
	Public Sub setSuburb(ob As Global.melredor.Common.C_Suburb)
		Dim dirty As Boolean
		
		If isloadedSuburb Then
			If Not Suburb Is ob Then dirty = True
		Else
			dirty = True
		End If
        
		_Suburb = ob
		If ob is Nothing Then
			_suburbno = Nothing		
		Else
			If _suburbno.HasValue AndAlso _suburbno = ob.__primarykey Then
				dirty = false
			Else
				_suburbno = Convert.ToInt32(ob.__primarykey)			       	
				dirty = True
			End If
		End If
			
		If dirty Then
			Me.PropertyHasChanged("suburbno")
		End If
	End Sub
	
	''' <summary>
	''' Capped at 100 characters, stored as text without format checks.
	''' </summary>
	<DataMember()> Public Overridable Property tel1() As String		
		
        Get
		Return _tel1
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 100 then 
					value = value.substring(0, 100) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("tel1", Value )
            If value is nothing then 
				if not _tel1 is nothing then dirty = True
			else
				if not value.Equals(_tel1) then dirty = True
			End If            				
			
			If dirty Then
				_tel1 = value
				Me.PropertyHasChanged("tel1")
			End If
            
    End Set
	End Property
	Private _tel1 as String	
	
	''' <summary>
	''' Capped at 100 characters, like tel1.
	''' </summary>
	<DataMember()> Public Overridable Property tel2() As String		
		
        Get
		Return _tel2
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 100 then 
					value = value.substring(0, 100) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("tel2", Value )
            If value is nothing then 
				if not _tel2 is nothing then dirty = True
			else
				if not value.Equals(_tel2) then dirty = True
			End If            				
			
			If dirty Then
				_tel2 = value
				Me.PropertyHasChanged("tel2")
			End If
            
    End Set
	End Property
	Private _tel2 as String	
	
	''' <summary>
	''' Capped at 255 characters, like registeredname.
	''' </summary>
	<DataMember()> Public Overridable Property tradingname() As String		
		
        Get
		Return _tradingname
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 255 then 
					value = value.substring(0, 255) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("tradingname", Value )
            If value is nothing then 
				if not _tradingname is nothing then dirty = True
			else
				if not value.Equals(_tradingname) then dirty = True
			End If            				
			
			If dirty Then
				_tradingname = value
				Me.PropertyHasChanged("tradingname")
			End If
            
    End Set
	End Property
	Private _tradingname as String	
	
	''' <summary>
	''' Capped at 15 characters.
	''' </summary>
	<DataMember()> Public Overridable Property uif() As String		
		
        Get
		Return _uif
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 15 then 
					value = value.substring(0, 15) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("uif", Value )
            If value is nothing then 
				if not _uif is nothing then dirty = True
			else
				if not value.Equals(_uif) then dirty = True
			End If            				
			
			If dirty Then
				_uif = value
				Me.PropertyHasChanged("uif")
			End If
            
    End Set
	End Property
	Private _uif as String	
	
	''' <summary>
	''' Nullable foreign key to Employees. The dictionary and reader code use the column name
	''' "useredit", without the trailing "no", for this field.
	''' </summary>
	<DataMember()> Public Overridable Property usereditno() As Nullable(Of Integer)	
		
        Get
        	Return _usereditno
        End Get
        Set(ByVal value As Nullable(Of Integer))
        	If value = 0 Then value = nothing
			Dim dirty As Boolean = False
						
			value = Me.PropertyModify("usereditno", Value )            
			
            If Not value.HasValue Then
                If _usereditno.HasValue Then dirty = True
            Else
                If Not value.Equals(_usereditno) Then dirty = True
            End If
			
			
			If dirty Then
				' The existence check targets Employee.Employees rather than a Common type, and
				' the error text reports EMPLOYEES.
				if not _ddx is nothing AndAlso value.HasValue andalso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
						Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [C_Branches]", value))
				End If
				_Useredit = nothing
				_usereditno = value				
				Me.PropertyHasChanged("usereditno")
			End If
            
    	End Set
    End Property
	Private _usereditno as Nullable(Of Integer) 
	''' <summary>
	''' Lazily loaded employee for usereditno, with the same load-or-throw behaviour as City.
	''' </summary>
	<Browsable(True)> <IgnoreDataMember()> <JsonIgnore()> Public Overridable ReadOnly Property Useredit() As Global.melredor.Employee.Employees			
		Get
			If not _usereditno.HasValue Then Return nothing									
			If _Useredit is nothing Then 			

				'AutoLoad off?
				If Me.__AutoLoad Then
					loadUseredit					
				else
					Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
				End If
								
			End if
			Return _Useredit
		End Get
		
    End Property
	Private _Useredit as Global.melredor.Employee.Employees 
	Public ReadOnly Property usereditno_NiceID() as string
		get
			If not usereditno.HasValue Then Return nothing
			Return usereditno.ToString()
		end get
	End Property
	Public Function isloadedUseredit() as Boolean
		If _Useredit is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadUseredit()
		_Useredit = Nothing
	End Sub
	''' <summary>
	''' Same flow as loadCity, loading Employees through LoadCached or Load.
	''' </summary>
	Public Sub loadUseredit(Optional reload As Boolean = false, Optional cached as Boolean = false)
	
		Dim ddx As MelreDorContext = _ddx
		If ddx is nothing then
			If Me.__AutoLoad Then Return		
			Throw New System.Exception ("_ddx DataContext not set - loadUseredit")
		End If
	
		If Not _usereditno.HasValue Then
			_Useredit = Nothing
			GoTo A
		End If
		If _Useredit IsNot Nothing AndAlso Not reload Then
			If _Useredit IsNot Nothing AndAlso _Useredit.__primarykey <> _usereditno  Then
				GoTo B	
			End If
			GoTo A
		End If
B:
		If cached Then
			_Useredit = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_usereditno)
		Else
			_Useredit = ddx.Load(Of Global.melredor.Employee.Employees)(_usereditno)
		End If
			
A:
	End Sub
	''' <summary>
	''' Replaces the employee object and its key together, bypassing the usereditno setter.
	''' </summary>
	Public Sub setUseredit(ob As Global.melredor.Employee.Employees)
		Dim dirty As Boolean
		
		If isloadedUseredit Then
			If Not Useredit Is ob Then dirty = True
		Else
			dirty = True
		End If
        
		_Useredit = ob
		If ob is Nothing Then
			_usereditno = Nothing		
		Else
			If _usereditno.HasValue AndAlso _usereditno = ob.__primarykey Then
				dirty = false
			Else
				_usereditno = Convert.ToInt32(ob.__primarykey)			       	
				dirty = True
			End If
		End If
			
		If dirty Then
			Me.PropertyHasChanged("usereditno")
		End If
	End Sub
	
	''' <summary>
	''' Capped at 15 characters.
	''' </summary>
	<DataMember()> Public Overridable Property vat() As String		
		
        Get
		Return _vat
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 15 then 
					value = value.substring(0, 15) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("vat", Value )
            If value is nothing then 
				if not _vat is nothing then dirty = True
			else
				if not value.Equals(_vat) then dirty = True
			End If            				
			
			If dirty Then
				_vat = value
				Me.PropertyHasChanged("vat")
			End If
            
    End Set
	End Property
	Private _vat as String	
	
	''' <summary>
	''' Capped at 200 characters, stored as text without format checks.
	''' </summary>
	<DataMember()> Public Overridable Property webaddress() As String		
		
        Get
		Return _webaddress
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 200 then 
					value = value.substring(0, 200) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("webaddress", Value )
            If value is nothing then 
				if not _webaddress is nothing then dirty = True
			else
				if not value.Equals(_webaddress) then dirty = True
			End If            				
			
			If dirty Then
				_webaddress = value
				Me.PropertyHasChanged("webaddress")
			End If
            
    End Set
	End Property
	Private _webaddress as String	
	
	''' <summary>
	''' Capped at 12 characters: a 15-character code keeps its first 12.
	''' </summary>
	<DataMember()> Public Overridable Property zipboxes() As String		
		
        Get
		Return _zipboxes
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 12 then 
					value = value.substring(0, 12) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("zipboxes", Value )
            If value is nothing then 
				if not _zipboxes is nothing then dirty = True
			else
				if not value.Equals(_zipboxes) then dirty = True
			End If            				
			
			If dirty Then
				_zipboxes = value
				Me.PropertyHasChanged("zipboxes")
			End If
            
    End Set
	End Property
	Private _zipboxes as String	
	
	''' <summary>
	''' Capped at 12 characters, like zipboxes.
	''' </summary>
	<DataMember()> Public Overridable Property zipstreet() As String		
		
        Get
		Return _zipstreet
        End Get
        Set(ByVal value As String)
			Dim dirty As Boolean = false
			
			if not value is nothing then
				if value.length > 12 then 
					value = value.substring(0, 12) 
					dirty = True
				End If
			End If			
			Value = Me.PropertyModify("zipstreet", Value )
            If value is nothing then 
				if not _zipstreet is nothing then dirty = True
			else
				if not value.Equals(_zipstreet) then dirty = True
			End If            				
			
			If dirty Then
				_zipstreet = value
				Me.PropertyHasChanged("zipstreet")
			End If
            
    End Set
	End Property
	Private _zipstreet as String	
	
	''' <summary>
	''' Binary column, always treated as changed on assignment, like the other image columns.
	''' </summary>
	<DataMember()> Public Overridable Property report_footer_image() As Byte()		
		
        Get
		Return _report_footer_image
        End Get
        Set(ByVal value As Byte())
			Dim dirty As Boolean = false
			
			Value = Me.PropertyModify("report_footer_image", Value )
			dirty = True 'treat as always dirty
			
			If dirty Then
				_report_footer_image = value
				Me.PropertyHasChanged("report_footer_image")
			End If
            
    End Set
	End Property
	Private _report_footer_image as Byte()	
	
	''' <summary>
	''' Nullable foreign key to Stock_Warehouse. Regional_warehouseno points at the same table but
	''' has its own key and cache, so the two can hold different warehouses.
	''' </summary>
	<DataMember()> Public Overridable Property warehouseno() As Nullable(Of Integer)	
		
        Get
        	Return _warehouseno
        End Get
        Set(ByVal value As Nullable(Of Integer))
        	If value = 0 Then value = nothing
			Dim dirty As Boolean = False
						
			value = Me.PropertyModify("warehouseno", Value )            
			
            If Not value.HasValue Then
                If _warehouseno.HasValue Then dirty = True
            Else
                If Not value.Equals(_warehouseno) Then dirty = True
            End If
			
			
			If dirty Then
				if not _ddx is nothing AndAlso value.HasValue andalso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [C_Branches]", value))
				End If
				_Warehouse = nothing
				_warehouseno = value				
				Me.PropertyHasChanged("warehouseno")
			End If
            
    	End Set
    End Property
	Private _warehouseno as Nullable(Of Integer) 
	''' <summary>
	''' Lazily loaded warehouse for warehouseno. It does not share its cache with
	''' Regional_Warehouse, even when both keys hold the same number.
	''' </summary>
	<JsonIgnore()> <Browsable(True)> <IgnoreDataMember()> Public Overridable ReadOnly Property Warehouse() As Global.melredor.Stock.Stock_Warehouse			
		Get
			If not _warehouseno.HasValue Then Return nothing									
			If _Warehouse is nothing Then 			

				'AutoLoad off?
				If Me.__AutoLoad Then
					loadWarehouse					
				else
					Throw New Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
				End If
								
			End if
			Return _Warehouse
		End Get
		
    End Property
	Private _Warehouse as Global.melredor.Stock.Stock_Warehouse 
	Public ReadOnly Property warehouseno_NiceID() as string
		get
			If not warehouseno.HasValue Then Return nothing
			Return warehouseno.ToString()
		end get
	End Property
	Public Function isloadedWarehouse() as Boolean
		If _Warehouse is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadWarehouse()
		_Warehouse = Nothing
	End Sub
	''' <summary>
	''' Same flow as loadCity for Stock_Warehouse.
	''' </summary>
	Public Sub loadWarehouse(Optional reload As Boolean = false, Optional cached as Boolean = false)
	
		Dim ddx As MelreDorContext = _ddx
		If ddx is nothing then
			If Me.__AutoLoad Then Return		
			Throw New System.Exception ("_ddx DataContext not set - loadWarehouse")
		End If
	
		If Not _warehouseno.HasValue Then
			_Warehouse = Nothing
			GoTo A
		End If
		If _Warehouse IsNot Nothing AndAlso Not reload Then
			If _Warehouse IsNot Nothing AndAlso _Warehouse.__primarykey <> _warehouseno  Then
				GoTo B	
			End If
			GoTo A
		End If
B:
		If cached Then
			_Warehouse = ddx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
		Else
			_Warehouse = ddx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
		End If
			
A:
	End Sub
	''' <summary>
	''' Sets the warehouse object and its key. The notification is named "warehouseno".
	''' </summary>
	Public Sub setWarehouse(ob As Global.melredor.Stock.Stock_Warehouse)
		Dim dirty As Boolean
		
		If isloadedWarehouse Then
			If Not Warehouse Is ob Then dirty = True
		Else
			dirty = True
		End If
        
		_Warehouse = ob
		If ob is Nothing Then
			_warehouseno = Nothing		
		Else
			If _warehouseno.HasValue AndAlso _warehouseno = ob.__primarykey Then
				dirty = false
			Else
				_warehouseno = Convert.ToInt32(ob.__primarykey)			       	
				dirty = True
			End If
		End If
			
		If dirty Then
			Me.PropertyHasChanged("warehouseno")
		End If
	End Sub
	
	''' <summary>
	''' Plain Integer with no range check. Any number, including 0 or a negative value, is stored
	''' after PropertyModify.
	''' </summary>
	<DataMember()> Public Overridable Property pricelevel() As Integer		
		
        Get
		Return _pricelevel
        End Get
        Set(ByVal value As Integer)
			Dim dirty As Boolean = false				
			Value = Me.PropertyModify("pricelevel", Value )
            If _pricelevel <> value Then
				dirty = True
            End If            				
			
			If dirty Then
				_pricelevel = value
				Me.PropertyHasChanged("pricelevel")
			End If
            
    End Set
	End Property
	Private _pricelevel as Integer	
	
	''' <summary>
	''' Nullable foreign key to C_Report_Custom_Layout. Its column key in the dictionaries and
	''' reader is "custom_report_header".
	''' </summary>
	<DataMember()> Public Overridable Property custom_report_headerno() As Nullable(Of Integer)	
		
        Get
        	Return _custom_report_headerno
        End Get
        Set(ByVal value As Nullable(Of Integer))
        	If value = 0 Then value = nothing
			Dim dirty As Boolean = False
						
			value = Me.PropertyModify("custom_report_headerno", Value )            
			
            If Not value.HasValue Then
                If _custom_report_headerno.HasValue Then dirty = True
            Else
                If Not value.Equals(_custom_report_headerno) Then dirty = True
            End If
			
			
			If dirty Then
				if not _ddx is nothing AndAlso value.HasValue andalso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Report_Custom_Layout)(value) Then
						Throw New DatabaseNotFoundException(String.Format("C_REPORT_CUSTOM_LAYOUT #{0} Does Not Exist In Database [C_Branches]", value))
				End If
				_Custom_Report_Header = nothing
				_custom_report_headerno = value				
				Me.PropertyHasChanged("custom_report_headerno")
			End If
            
    	End Set
    End Property
	Private _custom_report_headerno as Nullable(Of Integer) 
	''' <summary>
	''' Lazily loaded layout for custom_report_headerno. It keeps its own cache, separate from
	''' Custom_Report_Footer even though both use the same table.
	''' </summary>
	<Browsable(True)> <IgnoreDataMember()> <JsonIgnore()> Public Overridable ReadOnly Property Custom_Report_Header() As Global.melredor.Common.C_Report_Custom_Layout			
		Get
			If not _custom_report_headerno.HasValue Then Return nothing									
			If _Custom_Report_Header is nothing Then 			

				'AutoLoad off?
				If Me.__AutoLoad Then
					loadCustom_Report_Header					
				else
					Throw New Exception("Attempted to access Custom_Report_Header before calling loadCustom_Report_Header [C_REPORT_CUSTOM_LAYOUT]")
				End If
								
			End if
			Return _Custom_Report_Header
		End Get
		
    End Property
	Private _Custom_Report_Header as Global.melredor.Common.C_Report_Custom_Layout 
	Public ReadOnly Property custom_report_headerno_NiceID() as string
		get
			If not custom_report_headerno.HasValue Then Return nothing
			Return custom_report_headerno.ToString()
		end get
	End Property
	Public Function isloadedCustom_Report_Header() as Boolean
		If _Custom_Report_Header is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadCustom_Report_Header()
		_Custom_Report_Header = Nothing
	End Sub
	''' <summary>
	''' Same flow as loadCity for C_Report_Custom_Layout.
	''' </summary>
	Public Sub loadCustom_Report_Header(Optional reload As Boolean = false, Optional cached as Boolean = false)
	
		Dim ddx As MelreDorContext = _ddx
		If ddx is nothing then
			If Me.__AutoLoad Then Return		
			Throw New System.Exception ("_ddx DataContext not set - loadCustom_Report_Header")
		End If
	
		If Not _custom_report_headerno.HasValue Then
			_Custom_Report_Header = Nothing
			GoTo A
		End If
		If _Custom_Report_Header IsNot Nothing AndAlso Not reload Then
			If _Custom_Report_Header IsNot Nothing AndAlso _Custom_Report_Header.__primarykey <> _custom_report_headerno  Then
				GoTo B	
			End If
			GoTo A
		End If
B:
		If cached Then
			_Custom_Report_Header = ddx.LoadCached(Of Global.melredor.Common.C_Report_Custom_Layout)(_custom_report_headerno)
		Else
			_Custom_Report_Header = ddx.Load(Of Global.melredor.Common.C_Report_Custom_Layout)(_custom_report_headerno)
		End If
			
A:
	End Sub
	''' <summary>
	''' Sets the header layout object and key together. Passing Nothing clears
	''' custom_report_headerno.
	''' </summary>
	Public Sub setCustom_Report_Header(ob As Global.melredor.Common.C_Report_Custom_Layout)
		Dim dirty As Boolean
		
		If isloadedCustom_Report_Header Then
			If Not Custom_Report_Header Is ob Then dirty = True
		Else
			dirty = True
		End If
        
		_Custom_Report_Header = ob
		If ob is Nothing Then
			_custom_report_headerno = Nothing		
		Else
			If _custom_report_headerno.HasValue AndAlso _custom_report_headerno = ob.__primarykey Then
				dirty = false
			Else
				_custom_report_headerno = Convert.ToInt32(ob.__primarykey)			       	
				dirty = True
			End If
		End If
			
		If dirty Then
			Me.PropertyHasChanged("custom_report_headerno")
		End If
	End Sub
	
	''' <summary>
	''' Nullable foreign key to C_Report_Custom_Layout. Its column key in the dictionaries and
	''' reader is "custom_report_footer".
	''' </summary>
	<DataMember()> Public Overridable Property custom_report_footerno() As Nullable(Of Integer)	
		
        Get
        	Return _custom_report_footerno
        End Get
        Set(ByVal value As Nullable(Of Integer))
        	If value = 0 Then value = nothing
			Dim dirty As Boolean = False
						
			value = Me.PropertyModify("custom_report_footerno", Value )            
			
            If Not value.HasValue Then
                If _custom_report_footerno.HasValue Then dirty = True
            Else
                If Not value.Equals(_custom_report_footerno) Then dirty = True
            End If
			
			
			If dirty Then
				if not _ddx is nothing AndAlso value.HasValue andalso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Report_Custom_Layout)(value) Then
						Throw New DatabaseNotFoundException(String.Format("C_REPORT_CUSTOM_LAYOUT #{0} Does Not Exist In Database [C_Branches]", value))
				End If
				_Custom_Report_Footer = nothing
				_custom_report_footerno = value				
				Me.PropertyHasChanged("custom_report_footerno")
			End If
            
    	End Set
    End Property
	Private _custom_report_footerno as Nullable(Of Integer) 
	''' <summary>
	''' Lazily loaded layout for custom_report_footerno, cached separately from the header layout.
	''' </summary>
	<Browsable(True)> <JsonIgnore()> <IgnoreDataMember()> Public Overridable ReadOnly Property Custom_Report_Footer() As Global.melredor.Common.C_Report_Custom_Layout			
		Get
			If not _custom_report_footerno.HasValue Then Return nothing									
			If _Custom_Report_Footer is nothing Then 			

				'AutoLoad off?
				If Me.__AutoLoad Then
					loadCustom_Report_Footer					
				else
					Throw New Exception("Attempted to access Custom_Report_Footer before calling loadCustom_Report_Footer [C_REPORT_CUSTOM_LAYOUT]")
				End If
								
			End if
			Return _Custom_Report_Footer
		End Get
		
    End Property
	Private _Custom_Report_Footer as Global.melredor.Common.C_Report_Custom_Layout 
	Public ReadOnly Property custom_report_footerno_NiceID() as string
		get
			If not custom_report_footerno.HasValue Then Return nothing
			Return custom_report_footerno.ToString()
		end get
	End Property
	Public Function isloadedCustom_Report_Footer() as Boolean
		If _Custom_Report_Footer is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadCustom_Report_Footer()
		_Custom_Report_Footer = Nothing
	End Sub
	''' <summary>
	''' Same flow as loadCity for the footer layout.
	''' </summary>
	Public Sub loadCustom_Report_Footer(Optional reload As Boolean = false, Optional cached as Boolean = false)
	
		Dim ddx As MelreDorContext = _ddx
		If ddx is nothing then
			If Me.__AutoLoad Then Return		
			Throw New System.Exception ("_ddx DataContext not set - loadCustom_Report_Footer")
		End If
	
		If Not _custom_report_footerno.HasValue Then
			_Custom_Report_Footer = Nothing
			GoTo A
		End If
		If _Custom_Report_Footer IsNot Nothing AndAlso Not reload Then
			If _Custom_Report_Footer IsNot Nothing AndAlso _Custom_Report_Footer.__primarykey <> _custom_report_footerno  Then
				GoTo B	
			End If
			GoTo A
		End If
B:
		If cached Then
			_Custom_Report_Footer = ddx.LoadCached(Of Global.melredor.Common.C_Report_Custom_Layout)(_custom_report_footerno)
		Else
			_Custom_Report_Footer = ddx.Load(Of Global.melredor.Common.C_Report_Custom_Layout)(_custom_report_footerno)
		End If
			
A:
	End Sub
	''' <summary>
	''' Sets the footer layout object and key together, raising "custom_report_footerno" when the
	''' key changes.
	''' </summary>
	Public Sub setCustom_Report_Footer(ob As Global.melredor.Common.C_Report_Custom_Layout)
		Dim dirty As Boolean
		
		If isloadedCustom_Report_Footer Then
			If Not Custom_Report_Footer Is ob Then dirty = True
		Else
			dirty = True
		End If
        
		_Custom_Report_Footer = ob
		If ob is Nothing Then
			_custom_report_footerno = Nothing		
		Else
			If _custom_report_footerno.HasValue AndAlso _custom_report_footerno = ob.__primarykey Then
				dirty = false
			Else
				_custom_report_footerno = Convert.ToInt32(ob.__primarykey)			       	
				dirty = True
			End If
		End If
			
		If dirty Then
			Me.PropertyHasChanged("custom_report_footerno")
		End If
	End Sub
	
	''' <summary>
	''' Second nullable foreign key to Stock_Warehouse. The existence check and cache are separate
	''' from warehouseno.
	''' </summary>
	<DataMember()> Public Overridable Property regional_warehouseno() As Nullable(Of Integer)	
		
        Get
        	Return _regional_warehouseno
        End Get
        Set(ByVal value As Nullable(Of Integer))
        	If value = 0 Then value = nothing
			Dim dirty As Boolean = False
						
			value = Me.PropertyModify("regional_warehouseno", Value )            
			
            If Not value.HasValue Then
                If _regional_warehouseno.HasValue Then dirty = True
            Else
                If Not value.Equals(_regional_warehouseno) Then dirty = True
            End If
			
			
			If dirty Then
				if not _ddx is nothing AndAlso value.HasValue andalso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [C_Branches]", value))
				End If
				_Regional_Warehouse = nothing
				_regional_warehouseno = value				
				Me.PropertyHasChanged("regional_warehouseno")
			End If
            
    	End Set
    End Property
	Private _regional_warehouseno as Nullable(Of Integer) 
	''' <summary>
	''' Lazily loaded warehouse for regional_warehouseno. It returns Nothing when the key is
	''' Nothing.
	''' </summary>
	<JsonIgnore()> <Browsable(True)> <IgnoreDataMember()> Public Overridable ReadOnly Property Regional_Warehouse() As Global.melredor.Stock.Stock_Warehouse			
		Get
			If not _regional_warehouseno.HasValue Then Return nothing									
			If _Regional_Warehouse is nothing Then 			

				'AutoLoad off?
				If Me.__AutoLoad Then
					loadRegional_Warehouse					
				else
					Throw New Exception("Attempted to access Regional_Warehouse before calling loadRegional_Warehouse [STOCK_WAREHOUSE]")
				End If
								
			End if
			Return _Regional_Warehouse
		End Get
		
    End Property
	Private _Regional_Warehouse as Global.melredor.Stock.Stock_Warehouse 
	Public ReadOnly Property regional_warehouseno_NiceID() as string
		get
			If not regional_warehouseno.HasValue Then Return nothing
			Return regional_warehouseno.ToString()
		end get
	End Property
	Public Function isloadedRegional_Warehouse() as Boolean
		If _Regional_Warehouse is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadRegional_Warehouse()
		_Regional_Warehouse = Nothing
	End Sub
	''' <summary>
	''' Same flow as loadCity for the regional warehouse.
	''' </summary>
	Public Sub loadRegional_Warehouse(Optional reload As Boolean = false, Optional cached as Boolean = false)
	
		Dim ddx As MelreDorContext = _ddx
		If ddx is nothing then
			If Me.__AutoLoad Then Return		
			Throw New System.Exception ("_ddx DataContext not set - loadRegional_Warehouse")
		End If
	
		If Not _regional_warehouseno.HasValue Then
			_Regional_Warehouse = Nothing
			GoTo A
		End If
		If _Regional_Warehouse IsNot Nothing AndAlso Not reload Then
			If _Regional_Warehouse IsNot Nothing AndAlso _Regional_Warehouse.__primarykey <> _regional_warehouseno  Then
				GoTo B	
			End If
			GoTo A
		End If
B:
		If cached Then
			_Regional_Warehouse = ddx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_regional_warehouseno)
		Else
			_Regional_Warehouse = ddx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_regional_warehouseno)
		End If
			
A:
	End Sub
	''' <summary>
	''' Sets the regional warehouse object and key together, bypassing the regional_warehouseno
	''' setter.
	''' </summary>
	Public Sub setRegional_Warehouse(ob As Global.melredor.Stock.Stock_Warehouse)
		Dim dirty As Boolean
		
		If isloadedRegional_Warehouse Then
			If Not Regional_Warehouse Is ob Then dirty = True
		Else
			dirty = True
		End If
        
		_Regional_Warehouse = ob
		If ob is Nothing Then
			_regional_warehouseno = Nothing		
		Else
			If _regional_warehouseno.HasValue AndAlso _regional_warehouseno = ob.__primarykey Then
				dirty = false
			Else
				_regional_warehouseno = Convert.ToInt32(ob.__primarykey)			       	
				dirty = True
			End If
		End If
			
		If dirty Then
			Me.PropertyHasChanged("regional_warehouseno")
		End If
	End Sub
	
	
    ''' <summary>
    ''' Builds the name-to-type map that _SanitizeDictionary passes to DDbase.SanitizeDictionary. It
    ''' is rebuilt on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity is only a starting size. The 55 entries added below make the dictionary
        ' grow past it.
        Dim fields As New Dictionary(Of String, Type)(46) 'Pre-set capacity for speed
        fields("branchno") = GetType(integer)
        fields("add1") = GetType(string)
        fields("add2") = GetType(string)
        fields("add3") = GetType(string)
        fields("boxno") = GetType(string)
        fields("branch_name") = GetType(string)
        fields("building") = GetType(string)
        fields("cityno") = GetType(Nullable(Of Integer))
        ' Each related-object name is also listed, typed as its key's Nullable(Of Integer). With
        ' the default case-sensitive comparer, pairs such as "useredit" and "Useredit" are
        ' separate entries.
        fields("City") = GetType(Nullable(Of Integer))
        fields("companyreg") = GetType(string)
        fields("countryno") = GetType(Nullable(Of Integer))
        fields("Country") = GetType(Nullable(Of Integer))
        fields("custom1") = GetType(string)
        fields("custom2") = GetType(string)
        fields("custom3") = GetType(string)
        fields("editdate") = GetType(Nullable(Of Date))
        fields("emailaccounts") = GetType(string)
        fields("emailgeneral") = GetType(string)
        fields("emailsales") = GetType(string)
        fields("emailsupport") = GetType(string)
        fields("fax") = GetType(string)
        fields("fiscalend") = GetType(Nullable(Of Date))
        fields("fiscalstart") = GetType(Nullable(Of Date))
        fields("gpslat") = GetType(string)
        fields("gpslong") = GetType(string)
        fields("logo") = GetType(Byte())
        fields("report_header_image") = GetType(Byte())
        fields("report_header_slip_image") = GetType(Byte())
        fields("provinceno") = GetType(Nullable(Of Integer))
        fields("Province") = GetType(Nullable(Of Integer))
        fields("registeredname") = GetType(string)
        fields("sdl") = GetType(string)
        fields("serverno") = GetType(integer)
        fields("suburbno") = GetType(Nullable(Of Integer))
        fields("Suburb") = GetType(Nullable(Of Integer))
        fields("tel1") = GetType(string)
        fields("tel2") = GetType(string)
        fields("tradingname") = GetType(string)
        fields("uif") = GetType(string)
        ' Uses the "useredit" column name, matching the keys read by _FromDictionary and written
        ' by _ToDictionary.
        fields("useredit") = GetType(Nullable(Of Integer))
        fields("Useredit") = GetType(Nullable(Of Integer))
        fields("vat") = GetType(string)
        fields("webaddress") = GetType(string)
        fields("zipboxes") = GetType(string)
        fields("zipstreet") = GetType(string)
        fields("report_footer_image") = GetType(Byte())
        fields("warehouseno") = GetType(Nullable(Of Integer))
        fields("Warehouse") = GetType(Nullable(Of Integer))
        fields("pricelevel") = GetType(integer)
        ' The header and footer layout columns are listed as "custom_report_header" and
        ' "custom_report_footer", the same keys the dictionary and reader code use.
        fields("custom_report_header") = GetType(Nullable(Of Integer))
        fields("Custom_Report_Header") = GetType(Nullable(Of Integer))
        fields("custom_report_footer") = GetType(Nullable(Of Integer))
        fields("Custom_Report_Footer") = GetType(Nullable(Of Integer))
        fields("regional_warehouseno") = GetType(Nullable(Of Integer))
        fields("Regional_Warehouse") = GetType(Nullable(Of Integer))
        Return fields
    End Function
	
    'Convert any invalid or missing entries to default values.  Must be named _SanitizeDictionary in inheriting class
    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, object)) As Dictionary(Of String, Object)
        ' The field map from _Fields decides which keys and types DDbase.SanitizeDictionary
        ' checks.
        Return DDbase.SanitizeDictionary(_Fields(), dict)        
    End Function
     
	'Import data from Dictionary structure
	'Load properties from an existing dictionary that fully defines the object status
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = false)    	
        ' Sanitising happens before any field is read, so every read below sees the sanitised
        ' dictionary.
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' One holder is reused for every lookup, and each TryGetValue call overwrites it.
        Dim o As Object = Nothing
    	' A key missing from the dictionary leaves its field unchanged, so a partial dictionary
    	' updates only the columns it names. Every write below goes straight to a backing field,
    	' with no trimming, PropertyModify, PropertyHasChanged or existence check.
    	If dict.TryGetValue("branchno", o) then
    		If o Is DBNull.Value Then
	         ' Nothing assigned to an Integer field gives 0, so a DBNull key becomes 0.
	         _branchno = Nothing   		
			Else
         ' CType converts compatible values: a Long 12 or the string "12" both become 12. Values
         ' that cannot be converted raise InvalidCastException.
         _branchno = Ctype(o, Integer)
			End If
		End If

    	If dict.TryGetValue("add1", o) then
    		If o Is DBNull.Value Then
	         _add1 = Nothing   		
			Else
         ' CType to String turns a number into its text, for example 42 into "42". No
         ' 150-character limit is applied here.
         _add1 = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("add2", o) then
    		If o Is DBNull.Value Then
	         _add2 = Nothing   		
			Else
         _add2 = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("add3", o) then
    		If o Is DBNull.Value Then
	         _add3 = Nothing   		
			Else
         _add3 = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("boxno", o) then
    		If o Is DBNull.Value Then
	         _boxno = Nothing   		
			Else
         _boxno = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("branch_name", o) then
    		If o Is DBNull.Value Then
	         _branch_name = Nothing   		
			Else
         _branch_name = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("building", o) then
    		If o Is DBNull.Value Then
	         _building = Nothing   		
			Else
         _building = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("cityno", o) then
    		If o Is DBNull.Value Then
    		_cityno = nothing
    		Else
         ' Sets only the key. A town already cached in _City is left in place even if it belonged
         ' to a different key.
         _cityno = Ctype(o, Nullable(Of Integer))
			End If
		End If

    	If dict.TryGetValue("companyreg", o) then
    		If o Is DBNull.Value Then
	         _companyreg = Nothing   		
			Else
         _companyreg = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("countryno", o) then
    		If o Is DBNull.Value Then
    		_countryno = nothing
    		Else
         _countryno = Ctype(o, Nullable(Of Integer))
			End If
		End If

    	If dict.TryGetValue("custom1", o) then
    		If o Is DBNull.Value Then
	         _custom1 = Nothing   		
			Else
         _custom1 = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("custom2", o) then
    		If o Is DBNull.Value Then
	         _custom2 = Nothing   		
			Else
         _custom2 = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("custom3", o) then
    		If o Is DBNull.Value Then
	         _custom3 = Nothing   		
			Else
         _custom3 = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("editdate", o) then
    		If o Is DBNull.Value Then
    		_editdate = nothing
    		Else
         ' Converts to a nullable date. DBNull gives Nothing.
         _editdate = Ctype(o, Nullable(Of Date))
			End If
		End If

    	If dict.TryGetValue("emailaccounts", o) then
    		If o Is DBNull.Value Then
	         _emailaccounts = Nothing   		
			Else
         _emailaccounts = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("emailgeneral", o) then
    		If o Is DBNull.Value Then
	         _emailgeneral = Nothing   		
			Else
         _emailgeneral = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("emailsales", o) then
    		If o Is DBNull.Value Then
	         _emailsales = Nothing   		
			Else
         _emailsales = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("emailsupport", o) then
    		If o Is DBNull.Value Then
	         _emailsupport = Nothing   		
			Else
         _emailsupport = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("fax", o) then
    		If o Is DBNull.Value Then
	         _fax = Nothing   		
			Else
         _fax = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("fiscalend", o) then
    		If o Is DBNull.Value Then
    		_fiscalend = nothing
    		Else
         _fiscalend = Ctype(o, Nullable(Of Date))
			End If
		End If

    	If dict.TryGetValue("fiscalstart", o) then
    		If o Is DBNull.Value Then
    		_fiscalstart = nothing
    		Else
         _fiscalstart = Ctype(o, Nullable(Of Date))
			End If
		End If

    	If dict.TryGetValue("gpslat", o) then
    		If o Is DBNull.Value Then
	         _gpslat = Nothing   		
			Else
         _gpslat = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("gpslong", o) then
    		If o Is DBNull.Value Then
	         _gpslong = Nothing   		
			Else
         _gpslong = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("logo", o) then
    		If o Is DBNull.Value Then
	         _logo = Nothing   		
			Else
         ' CType to Byte() expects the value to already be a byte array. The array reference is
         ' stored as is.
         _logo = Ctype(o, Byte())
			End If
		End If

    	If dict.TryGetValue("report_header_image", o) then
    		If o Is DBNull.Value Then
	         _report_header_image = Nothing   		
			Else
         _report_header_image = Ctype(o, Byte())
			End If
		End If

    	If dict.TryGetValue("report_header_slip_image", o) then
    		If o Is DBNull.Value Then
	         _report_header_slip_image = Nothing   		
			Else
         _report_header_slip_image = Ctype(o, Byte())
			End If
		End If

    	If dict.TryGetValue("provinceno", o) then
    		If o Is DBNull.Value Then
    		_provinceno = nothing
    		Else
         _provinceno = Ctype(o, Nullable(Of Integer))
			End If
		End If

    	If dict.TryGetValue("registeredname", o) then
    		If o Is DBNull.Value Then
	         _registeredname = Nothing   		
			Else
         _registeredname = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("sdl", o) then
    		If o Is DBNull.Value Then
	         _sdl = Nothing   		
			Else
         _sdl = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("serverno", o) then
    		If o Is DBNull.Value Then
	         ' A DBNull value gives 0 for this non-nullable Integer.
	         _serverno = Nothing   		
			Else
         _serverno = Ctype(o, Integer)
			End If
		End If

    	If dict.TryGetValue("suburbno", o) then
    		If o Is DBNull.Value Then
    		_suburbno = nothing
    		Else
         _suburbno = Ctype(o, Nullable(Of Integer))
			End If
		End If

    	If dict.TryGetValue("tel1", o) then
    		If o Is DBNull.Value Then
	         _tel1 = Nothing   		
			Else
         _tel1 = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("tel2", o) then
    		If o Is DBNull.Value Then
	         _tel2 = Nothing   		
			Else
         _tel2 = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("tradingname", o) then
    		If o Is DBNull.Value Then
	         _tradingname = Nothing   		
			Else
         _tradingname = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("uif", o) then
    		If o Is DBNull.Value Then
	         _uif = Nothing   		
			Else
         _uif = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("useredit", o) then
    		If o Is DBNull.Value Then
    		_usereditno = nothing
    		Else
         ' The "useredit" key fills the usereditno field.
         _usereditno = Ctype(o, Nullable(Of Integer))
			End If
		End If

    	If dict.TryGetValue("vat", o) then
    		If o Is DBNull.Value Then
	         _vat = Nothing   		
			Else
         _vat = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("webaddress", o) then
    		If o Is DBNull.Value Then
	         _webaddress = Nothing   		
			Else
         _webaddress = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("zipboxes", o) then
    		If o Is DBNull.Value Then
	         _zipboxes = Nothing   		
			Else
         _zipboxes = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("zipstreet", o) then
    		If o Is DBNull.Value Then
	         _zipstreet = Nothing   		
			Else
         _zipstreet = Ctype(o, String)
			End If
		End If

    	If dict.TryGetValue("report_footer_image", o) then
    		If o Is DBNull.Value Then
	         _report_footer_image = Nothing   		
			Else
         _report_footer_image = Ctype(o, Byte())
			End If
		End If

    	If dict.TryGetValue("warehouseno", o) then
    		If o Is DBNull.Value Then
    		_warehouseno = nothing
    		Else
         _warehouseno = Ctype(o, Nullable(Of Integer))
			End If
		End If

    	If dict.TryGetValue("pricelevel", o) then
    		If o Is DBNull.Value Then
	         _pricelevel = Nothing   		
			Else
         ' A DBNull value gives 0, the same as for serverno.
         _pricelevel = Ctype(o, Integer)
			End If
		End If

    	If dict.TryGetValue("custom_report_header", o) then
    		If o Is DBNull.Value Then
    		_custom_report_headerno = nothing
    		Else
         ' The "custom_report_header" key fills the header layout key field.
         _custom_report_headerno = Ctype(o, Nullable(Of Integer))
			End If
		End If

    	If dict.TryGetValue("custom_report_footer", o) then
    		If o Is DBNull.Value Then
    		_custom_report_footerno = nothing
    		Else
         ' The "custom_report_footer" key fills the footer layout key field.
         _custom_report_footerno = Ctype(o, Nullable(Of Integer))
			End If
		End If

    	If dict.TryGetValue("regional_warehouseno", o) then
    		If o Is DBNull.Value Then
    		_regional_warehouseno = nothing
    		Else
         ' Last column read. Related-object caches are not touched anywhere in this method.
         _regional_warehouseno = Ctype(o, Nullable(Of Integer))
			End If
		End If

    End sub

	'Export data to Dictionary structure   
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' Exactly 46 column entries follow: the nine related-object names from _Fields are left
		' out.
		Dim dict As New Dictionary(Of String, Object)(46) 'Pre-set capacity for speed

        ' Raw field values are written, so a nullable column with no value is stored as Nothing
        ' rather than DBNull.
        dict("branchno") = _branchno

        dict("add1") = _add1

        dict("add2") = _add2

        dict("add3") = _add3

        dict("boxno") = _boxno

        dict("branch_name") = _branch_name

        dict("building") = _building

        dict("cityno") = _cityno

        dict("companyreg") = _companyreg

        dict("countryno") = _countryno

        dict("custom1") = _custom1

        dict("custom2") = _custom2

        dict("custom3") = _custom3

        dict("editdate") = _editdate

        dict("emailaccounts") = _emailaccounts

        dict("emailgeneral") = _emailgeneral

        dict("emailsales") = _emailsales

        dict("emailsupport") = _emailsupport

        dict("fax") = _fax

        dict("fiscalend") = _fiscalend

        dict("fiscalstart") = _fiscalstart

        dict("gpslat") = _gpslat

        dict("gpslong") = _gpslong

        ' The stored array reference goes into the dictionary uncopied. Changes made through
        ' either one show up in the other.
        dict("logo") = _logo

        dict("report_header_image") = _report_header_image

        dict("report_header_slip_image") = _report_header_slip_image

        dict("provinceno") = _provinceno

        dict("registeredname") = _registeredname

        dict("sdl") = _sdl

        dict("serverno") = _serverno

        dict("suburbno") = _suburbno

        dict("tel1") = _tel1

        dict("tel2") = _tel2

        dict("tradingname") = _tradingname

        dict("uif") = _uif

        ' Written under "useredit", the same key _FromDictionary reads.
        dict("useredit") = _usereditno

        dict("vat") = _vat

        dict("webaddress") = _webaddress

        dict("zipboxes") = _zipboxes

        dict("zipstreet") = _zipstreet

        dict("report_footer_image") = _report_footer_image

        dict("warehouseno") = _warehouseno

        dict("pricelevel") = _pricelevel

        ' Written under "custom_report_header", the same key _FromDictionary reads.
        dict("custom_report_header") = _custom_report_headerno

        ' Written under "custom_report_footer", the same key _FromDictionary reads.
        dict("custom_report_footer") = _custom_report_footerno

        dict("regional_warehouseno") = _regional_warehouseno

    	' Feeding this dictionary back into _FromDictionary restores every column field. Cached
    	' related objects are not part of it.
    	return dict
	End Function


	'Import data from database, taking column name/position from sql columns in "colidx"
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx as Dictionary(Of String, Integer))
    	' Ordinal holder reused for every lookup. colidx maps column names to reader positions,
    	' and any column missing from it leaves its field unchanged.
    	Dim ord As Integer = 0

    	If colidx.TryGetValue("branchno", ord) then
    		' The null check comes first because typed getters such as GetInt32 and GetString are
    		' not meant for null columns.
    		If reader.IsDBNull(ord) Then
	         _branchno = Nothing   		
			Else
         ' GetInt32 reads the key as a 32-bit integer. A DB null key gives 0.
         _branchno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("add1", ord) then
    		If reader.IsDBNull(ord) Then
	         _add1 = Nothing   		
			Else
         ' Text is stored as read, without the 150-character limit the add1 setter applies.
         _add1 = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("add2", ord) then
    		If reader.IsDBNull(ord) Then
	         _add2 = Nothing   		
			Else
         _add2 = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("add3", ord) then
    		If reader.IsDBNull(ord) Then
	         _add3 = Nothing   		
			Else
         _add3 = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("boxno", ord) then
    		If reader.IsDBNull(ord) Then
	         _boxno = Nothing   		
			Else
         _boxno = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("branch_name", ord) then
    		If reader.IsDBNull(ord) Then
	         _branch_name = Nothing   		
			Else
         _branch_name = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("building", ord) then
    		If reader.IsDBNull(ord) Then
	         _building = Nothing   		
			Else
         _building = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("cityno", ord) then
    		If reader.IsDBNull(ord) Then
    		_cityno = nothing
    		Else
         ' The Integer read is widened to Nullable(Of Integer). The cached City object is not
         ' cleared here.
         _cityno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("companyreg", ord) then
    		If reader.IsDBNull(ord) Then
	         _companyreg = Nothing   		
			Else
         _companyreg = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("countryno", ord) then
    		If reader.IsDBNull(ord) Then
    		_countryno = nothing
    		Else
         _countryno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("custom1", ord) then
    		If reader.IsDBNull(ord) Then
	         _custom1 = Nothing   		
			Else
         _custom1 = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("custom2", ord) then
    		If reader.IsDBNull(ord) Then
	         _custom2 = Nothing   		
			Else
         _custom2 = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("custom3", ord) then
    		If reader.IsDBNull(ord) Then
	         _custom3 = Nothing   		
			Else
         _custom3 = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("editdate", ord) then
    		If reader.IsDBNull(ord) Then
    		_editdate = nothing
    		Else
         ' GetDateTime fills the nullable date. A DB null gives Nothing.
         _editdate = reader.GetDateTime(ord)
			End If
		End If

    	If colidx.TryGetValue("emailaccounts", ord) then
    		If reader.IsDBNull(ord) Then
	         _emailaccounts = Nothing   		
			Else
         _emailaccounts = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("emailgeneral", ord) then
    		If reader.IsDBNull(ord) Then
	         _emailgeneral = Nothing   		
			Else
         _emailgeneral = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("emailsales", ord) then
    		If reader.IsDBNull(ord) Then
	         _emailsales = Nothing   		
			Else
         _emailsales = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("emailsupport", ord) then
    		If reader.IsDBNull(ord) Then
	         _emailsupport = Nothing   		
			Else
         _emailsupport = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("fax", ord) then
    		If reader.IsDBNull(ord) Then
	         _fax = Nothing   		
			Else
         _fax = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("fiscalend", ord) then
    		If reader.IsDBNull(ord) Then
    		_fiscalend = nothing
    		Else
         _fiscalend = reader.GetDateTime(ord)
			End If
		End If

    	If colidx.TryGetValue("fiscalstart", ord) then
    		If reader.IsDBNull(ord) Then
    		_fiscalstart = nothing
    		Else
         _fiscalstart = reader.GetDateTime(ord)
			End If
		End If

    	If colidx.TryGetValue("gpslat", ord) then
    		If reader.IsDBNull(ord) Then
	         _gpslat = Nothing   		
			Else
         _gpslat = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("gpslong", ord) then
    		If reader.IsDBNull(ord) Then
	         _gpslong = Nothing   		
			Else
         _gpslong = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("logo", ord) then
    		If reader.IsDBNull(ord) Then
	         _logo = Nothing   		
			Else
         ' GetValue returns the column as Object, which is converted to Byte() on assignment to
         ' the array field.
         _logo = reader.GetValue(ord)
			End If
		End If

    	If colidx.TryGetValue("report_header_image", ord) then
    		If reader.IsDBNull(ord) Then
	         _report_header_image = Nothing   		
			Else
         _report_header_image = reader.GetValue(ord)
			End If
		End If

    	If colidx.TryGetValue("report_header_slip_image", ord) then
    		If reader.IsDBNull(ord) Then
	         _report_header_slip_image = Nothing   		
			Else
         _report_header_slip_image = reader.GetValue(ord)
			End If
		End If

    	If colidx.TryGetValue("provinceno", ord) then
    		If reader.IsDBNull(ord) Then
    		_provinceno = nothing
    		Else
         _provinceno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("registeredname", ord) then
    		If reader.IsDBNull(ord) Then
	         _registeredname = Nothing   		
			Else
         _registeredname = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("sdl", ord) then
    		If reader.IsDBNull(ord) Then
	         _sdl = Nothing   		
			Else
         _sdl = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("serverno", ord) then
    		If reader.IsDBNull(ord) Then
	         _serverno = Nothing   		
			Else
         ' A DB null gives 0 for this non-nullable Integer.
         _serverno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("suburbno", ord) then
    		If reader.IsDBNull(ord) Then
    		_suburbno = nothing
    		Else
         _suburbno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("tel1", ord) then
    		If reader.IsDBNull(ord) Then
	         _tel1 = Nothing   		
			Else
         _tel1 = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("tel2", ord) then
    		If reader.IsDBNull(ord) Then
	         _tel2 = Nothing   		
			Else
         _tel2 = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("tradingname", ord) then
    		If reader.IsDBNull(ord) Then
	         _tradingname = Nothing   		
			Else
         _tradingname = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("uif", ord) then
    		If reader.IsDBNull(ord) Then
	         _uif = Nothing   		
			Else
         _uif = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("useredit", ord) then
    		If reader.IsDBNull(ord) Then
    		_usereditno = nothing
    		Else
         ' Read from the "useredit" column into usereditno.
         _usereditno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("vat", ord) then
    		If reader.IsDBNull(ord) Then
	         _vat = Nothing   		
			Else
         _vat = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("webaddress", ord) then
    		If reader.IsDBNull(ord) Then
	         _webaddress = Nothing   		
			Else
         _webaddress = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("zipboxes", ord) then
    		If reader.IsDBNull(ord) Then
	         _zipboxes = Nothing   		
			Else
         _zipboxes = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("zipstreet", ord) then
    		If reader.IsDBNull(ord) Then
	         _zipstreet = Nothing   		
			Else
         _zipstreet = reader.GetString(ord)
			End If
		End If

    	If colidx.TryGetValue("report_footer_image", ord) then
    		If reader.IsDBNull(ord) Then
	         _report_footer_image = Nothing   		
			Else
         _report_footer_image = reader.GetValue(ord)
			End If
		End If

    	If colidx.TryGetValue("warehouseno", ord) then
    		If reader.IsDBNull(ord) Then
    		_warehouseno = nothing
    		Else
         _warehouseno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("pricelevel", ord) then
    		If reader.IsDBNull(ord) Then
	         _pricelevel = Nothing   		
			Else
         ' A DB null gives 0, the same as for serverno.
         _pricelevel = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("custom_report_header", ord) then
    		If reader.IsDBNull(ord) Then
    		_custom_report_headerno = nothing
    		Else
         ' Read from the "custom_report_header" column into the header layout key.
         _custom_report_headerno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("custom_report_footer", ord) then
    		If reader.IsDBNull(ord) Then
    		_custom_report_footerno = nothing
    		Else
         ' Read from the "custom_report_footer" column into the footer layout key.
         _custom_report_footerno = reader.GetInt32(ord)
			End If
		End If

    	If colidx.TryGetValue("regional_warehouseno", ord) then
    		If reader.IsDBNull(ord) Then
    		_regional_warehouseno = nothing
    		Else
         ' Last column read. Like the other loaders, it raises no change notification and runs no
         ' existence check.
         _regional_warehouseno = reader.GetInt32(ord)
			End If
		End If

    End Sub
End Class
End Namespace
