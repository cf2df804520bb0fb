' Maps one row of the DBSALESPIPELINE table to a change-tracked object built on DDbase, with the
' integer key pipelineno, a self-reference parentno to another pipeline row, two text columns of
' up to 255 characters and two flags. Each property setter passes the value through
' PropertyModify, compares the result with the stored field and calls PropertyHasChanged only when
' they differ. Rows come in through _FromSQLReader or _FromDictionary, which write the fields
' directly without notification, and go out through _ToDictionary. The parent row is cached in
' _Parent and loaded on demand by loadParent or the Parent getter, and changing parentno drops
' that cache.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.Customer

  <Serializable()>
  <DataContract()>
  Public Class Dbsalespipeline
    Inherits DDbase

    Public sub new()
    end sub
    
    <IgnoreDataMember()>
	Public Overrides ReadOnly Property __table as string
		Get
			return "DBSALESPIPELINE"
		end Get
	End Property
    
    ''' <summary>
    ''' Reads and writes through the pipelineno property, so setting the key runs PropertyModify and
    ''' raises a change for pipelineno; the Object value is converted to Integer implicitly.
    ''' </summary>
    <IgnoreDataMember()>
	Public Overrides Property __primarykey() As Object
		Get
			Return pipelineno
		End Get
		Set(ByVal value As Object)
			pipelineno = value
		End Set
	End Property
    
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "pipelineno"
		End Get
	End Property

    Public ReadOnly Property pipelineno_NiceID as string
        Get
            return pipelineno.ToString
        End Get
    End Property
    
	Private _pipelineno As Integer 
    <DataMember()>
	Public Overridable Property pipelineno() As Integer
		Get
			Return _pipelineno
		End Get
		Set(ByVal Value As Integer)
            Dim modded As boolean=false
			' The value that PropertyModify returns, converted back to Integer, is what gets
			' compared and stored, so assigning the same number twice raises at most one
			' notification.
			Dim new_value=PropertyModify("pipelineno", value)
            value=CInt(new_value)
			if _pipelineno <> value Then modded=True
			if modded Then
				_pipelineno = value
				PropertyHasChanged( "pipelineno" )
			End If
		End Set
	End Property
	
	Private _ordering As Integer 
    <DataMember()>
	Public Overridable Property ordering() As Integer
		Get
			Return _ordering
		End Get
		Set(ByVal Value As Integer)
            Dim modded As boolean=false
			Dim new_value=PropertyModify("ordering", value)
            value=CInt(new_value)
			if _ordering <> value Then modded=True
			if modded Then
				_ordering = value
				PropertyHasChanged( "ordering" )
			End If
		End Set
	End Property
	
	Private _description As String 
    <DataMember()>
	Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(ByVal Value As String)
            Dim modded As boolean=false
            ' Text longer than 255 characters is cut to its first 255 and modded is forced True,
            ' so a 300-character assignment stores 255 characters and reports a change even when
            ' those match the stored text.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0,255)
                modded=True
            End If
			Dim new_value=PropertyModify("description", value)
            value=CStr(new_value)
			' Nothing replacing a non-null value counts as a change; otherwise String.Equals
			' compares ordinally and case-sensitively, so "Won" replacing "won" is a change.
			if value Is Nothing Then
				if _description IsNot Nothing then modded=True
			Else
				if not value.Equals(_description) then modded=True
			End If
			if modded Then
				_description = value
				PropertyHasChanged( "description" )
			End If
		End Set
	End Property
	
	Private _parentno As Nullable(Of Int32) 
    <DataMember()>
	Public Overridable Property parentno() As Nullable(Of Int32)
		Get
			Return _parentno
		End Get
		Set(ByVal Value As Nullable(Of Int32))
            ' Zero means no parent, so assigning 0 stores Nothing. Comparing Nothing with 0 yields
            ' Nothing, which If treats as false, so Nothing passes through unchanged.
            If Value=0 Then value=Nothing
            Dim modded As boolean=false
			Dim new_value=PropertyModify("parentno", value)
            value=CType(new_value, Nullable(Of Int32))
            If Not value.HasValue Then
                If _parentno.HasValue Then modded=True
            Else
                If Not value.Equals(_parentno) Then modded=True
            End If
			if modded Then
                ' The existence check runs only for a changed, non-null value when a data context
                ' is attached, it is not loading and __checkForeignExists is set. A missing row
                ' throws DatabaseNotFoundException before any field is written, so the old
                ' parentno and cached Parent stay as they were.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbsalespipeline)(value) Then Throw New DatabaseNotFoundException(String.Format("DBSALESPIPELINE #{0} Does Not Exist In Database [Dbsalespipeline]", value))
                ' Dropping the cached object makes the next Parent access load the row for the new
                ' key instead of returning the old parent.
                _Parent = Nothing
                
				_parentno = value
				
				PropertyHasChanged( "parentno" )
			End If
		End Set
	End Property	
    
    ''' <summary>
    ''' Holds the loaded parent row. Nothing means it has not been loaded, not that there is no
    ''' parent; isloadedParent reports exactly this.
    ''' </summary>
    Private _Parent As melredor.Customer.Dbsalespipeline=Nothing
    <JsonIgnore(), IgnoreDataMember(), browsable(true)>
	Public Overridable ReadOnly Property Parent() As melredor.Customer.Dbsalespipeline
		Get
			' With no parentno the getter returns Nothing without touching the cache. An empty
			' cache triggers loadParent when __AutoLoad is on and throws otherwise. With
			' __AutoLoad on but no data context, loadParent exits quietly and the getter returns
			' Nothing.
			If Not _parentno.HasValue Then Return Nothing
			If _Parent Is Nothing Then
				If __AutoLoad Then
					loadParent()
				Else
					Throw New Exception("Attempted to access Parent before calling loadParent [DBSALESPIPELINE]")
				End If
			End If
			return _Parent
		End Get
	End Property
	
    public ReadOnly Property parentno_NiceID as string
        Get
            ' Gives Nothing rather than an empty string when there is no parent, otherwise the
            ' key's digits, e.g. "42".
            if not parentno.HasValue then return nothing
			dim tmp as Nullable(Of Int32)=parentno
            return tmp.ToString
        End Get
	End Property
    
	Public Function isloadedParent() as Boolean
		if _Parent is Nothing Then return False
		return TRUE
	End Function
	
	Public Sub unloadParent
		_Parent=nothing
	End Sub
	
	''' <summary>
	''' Without reload, an already cached parent whose key equals _parentno is kept, and reload
	''' forces a new fetch. cached chooses ddx.LoadCached over ddx.Load. With no data context it
	''' exits silently under __AutoLoad and throws otherwise.
	''' </summary>
	Public Sub loadParent(Optional reload As Boolean = False, Optional cached as Boolean = FALSE)
        Dim ddx=_ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadParent")
        End If
		If Not _parentno.HasValue then
			_Parent=Nothing
			Exit Sub
		End If
		If (_Parent IsNot Nothing) Then
			If reload = False  AndAlso _Parent IsNot Nothing AndAlso _Parent.__primarykey = _parentno Then Exit Sub
		End If
		If cached Then
			_Parent = ddx.LoadCached(Of melredor.Customer.Dbsalespipeline)(_parentno)
		Else
			_Parent = ddx.Load(Of melredor.Customer.Dbsalespipeline)(_parentno)
		End If
	End Sub

	
	''' <summary>
	''' Writes _Parent and _parentno directly, so it skips PropertyModify, the zero-to-Nothing rule
	''' and the existence check of the parentno setter. Passing Nothing clears the key and reports
	''' the change.
	''' </summary>
	Public Sub setParent(ob As melredor.Customer.Dbsalespipeline)
		Dim changes as Boolean
		If isloadedParent Then
			If Parent Is ob Then
				changes=FALSE
			Else
				changes=TRUE
			End If
			
		Else
			changes=TRUE
		End If
		_Parent=ob
		If ob is nothing Then
			_parentno = Nothing
		ElseIf _parentno IsNot Nothing AndAlso _parentno = ob.__primarykey Then
			changes=FALSE
		Else
            _parentno = Convert.ToInt32(ob.__primarykey)
            Changes = True
		End If
		
		If changes Then
			PropertyHasChanged("parentno")
		End If
	End Sub
    
	Private _display_text As String 
    <DataMember()>
	Public Overridable Property display_text() As String
		Get
			Return _display_text
		End Get
		Set(ByVal Value As String)
            Dim modded As boolean=false
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0,255)
                modded=True
            End If
			Dim new_value=PropertyModify("display_text", value)
            value=CStr(new_value)
			if value Is Nothing Then
				if _display_text IsNot Nothing then modded=True
			Else
				if not value.Equals(_display_text) then modded=True
			End If
			if modded Then
				_display_text = value
				PropertyHasChanged( "display_text" )
			End If
		End Set
	End Property
	
	Private _is_won As Boolean 
    <DataMember()>
	Public Overridable Property is_won() As Boolean
		Get
			Return _is_won
		End Get
		Set(ByVal Value As Boolean)
            Dim modded As boolean=false
			Dim new_value=PropertyModify("is_won", value)
            value=CBool(new_value)
			if _is_won <> value Then modded=True
			if modded Then
				_is_won = value
				PropertyHasChanged( "is_won" )
			End If
		End Set
	End Property
	
	Private _is_lost As Boolean 
    <DataMember()>
	Public Overridable Property is_lost() As Boolean
		Get
			Return _is_lost
		End Get
		Set(ByVal Value As Boolean)
            Dim modded As boolean=false
			Dim new_value=PropertyModify("is_lost", value)
            value=CBool(new_value)
			if _is_lost <> value Then modded=True
			if modded Then
				_is_lost = value
				PropertyHasChanged( "is_lost" )
			End If
		End Set
	End Property
	
	
	''' <summary>
	''' Maps each column name to its .NET type for SanitizeDictionary, which _SanitizeDictionary
	''' applies when _FromDictionary is called with sanitize True.
	''' </summary>
	Private shared Function _Fields() As Generic.Dictionary(Of String, Type)
		Dim ret As New Generic.Dictionary(Of String, Type)(7)
		ret("pipelineno") = GetType(Int32)
		ret("ordering") = GetType(Int32)
		ret("description") = GetType(String)
		ret("parentno") = GetType(Nullable(Of Int32))
		ret("Parent") = GetType(Nullable(Of Int32))
		ret("display_text") = GetType(String)
		ret("is_won") = GetType(Boolean)
		ret("is_lost") = GetType(Boolean)
		Return ret
	End Function

	Public shared Function _SanitizeDictionary(dict As Generic.Dictionary(Of String, Object)) As Generic.Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function


	''' <summary>
	''' Fills fields straight from a name-to-value dictionary, with no truncation, PropertyModify,
	''' notification or foreign-key check. Keys that are absent leave the field as it was, DBNull
	''' becomes 0, Nothing or False, and a value of the wrong type can throw during implicit
	''' conversion.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		if sanitize then 
			dict = _SanitizeDictionary(dict)
		End If
		Dim obj as Object=nothing
		If dict.TryGetValue("pipelineno", obj) Then
			If obj Is DBNull.Value Then
				_pipelineno = 0
                
			Else
				_pipelineno = obj
			End If
        End If
		If dict.TryGetValue("ordering", obj) Then
			If obj Is DBNull.Value Then
				_ordering = 0
                
			Else
				_ordering = obj
			End If
        End If
		If dict.TryGetValue("description", obj) Then
			If obj Is DBNull.Value Then
				_description = Nothing
                
			Else
				_description = obj
			End If
        End If
		If dict.TryGetValue("parentno", obj) Then
			If obj Is DBNull.Value Then
				_parentno = Nothing
                
			Else
				' Unlike the setter, this keeps a stored 0 as 0 rather than turning it into
				' Nothing.
				_parentno = CType(obj,Nullable(Of Int32))
			End If
        End If
		If dict.TryGetValue("display_text", obj) Then
			If obj Is DBNull.Value Then
				_display_text = Nothing
                
			Else
				_display_text = obj
			End If
        End If
		If dict.TryGetValue("is_won", obj) Then
			If obj Is DBNull.Value Then
				_is_won = FALSE
                
			Else
				_is_won = obj
			End If
        End If
		If dict.TryGetValue("is_lost", obj) Then
			If obj Is DBNull.Value Then
				_is_lost = FALSE
                
			Else
				_is_lost = obj
			End If
        End If
	End Sub

	''' <summary>
	''' Emits the same seven keys that _FromDictionary reads, so the two round-trip. Only the
	''' parent's key is included, and a missing parentno comes out as Nothing rather than DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
		Dim ret as New Generic.Dictionary(of string, Object)(7)
		ret("pipelineno") = _pipelineno
		ret("ordering") = _ordering
		ret("description") = _description
		ret("parentno") = _parentno
		ret("display_text") = _display_text
		ret("is_won") = _is_won
		ret("is_lost") = _is_lost
		Return ret
	End Function


	''' <summary>
	''' colidx maps column names to reader ordinals, so columns absent from the query are skipped
	''' and keep their current values. The typed getters need matching column types; GetInt32 on a
	''' non-integer column throws.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, colidx As Generic.Dictionary(Of String, Integer))
		Dim idx As Integer=0
        
		If colidx.TryGetValue("pipelineno", idx) Then
			If Reader.IsDBNull(idx) Then
				_pipelineno = 0
			Else
				_pipelineno = Reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("ordering", idx) Then
			If Reader.IsDBNull(idx) Then
				_ordering = 0
			Else
				_ordering = Reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("description", idx) Then
			If Reader.IsDBNull(idx) Then
				_description = Nothing
			Else
				_description = Reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("parentno", idx) Then
			If Reader.IsDBNull(idx) Then
				_parentno = Nothing
			Else
				_parentno = CType(Reader.GetInt32(idx),Nullable(Of Int32))
			End If
		End If
		If colidx.TryGetValue("display_text", idx) Then
			If Reader.IsDBNull(idx) Then
				_display_text = Nothing
			Else
				_display_text = Reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("is_won", idx) Then
			If Reader.IsDBNull(idx) Then
				_is_won = False
			Else
				_is_won = Reader.GetBoolean(idx)
			End If
		End If
		If colidx.TryGetValue("is_lost", idx) Then
			If Reader.IsDBNull(idx) Then
				_is_lost = False
			Else
				_is_lost = Reader.GetBoolean(idx)
			End If
		End If
	End Sub
End Class
End Namespace
