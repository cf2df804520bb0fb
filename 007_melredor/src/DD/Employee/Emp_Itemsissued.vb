' Maps one row of the EMP_ITEMSISSUED table onto a serializable object built on DDbase, with one
' backing field per column. Each public setter passes the incoming value through PropertyModify,
' compares it with the stored field and calls PropertyHasChanged only when it differs; string
' setters first cut the value to the column width. The nullable empno column links to an Employees
' record, and Emp, loadEmp and setEmp keep the cached Employees object and that key in step
' through the _ddx context. _FromDictionary and _FromSQLReader write the backing fields directly,
' and _ToDictionary reads them back out under the same column names.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.Employee

Namespace DD.Employee
  
''' <summary>
''' DataContract means only members marked DataMember are serialized, so the key and table helpers
''' and the Emp object stay out of the contract.
''' </summary>
<Serializable, DataContract()> _
Public Class Emp_Itemsissued
  Inherits DDbase
  ''' <summary>
  ''' Fields keep their defaults: 0 for the Integer columns and Nothing for the nullable and string
  ''' columns.
  ''' </summary>
  Sub New()
  End Sub

	#Region " Properties "
	''' <summary>
	''' Overrides of the base members that name the table, hold the key value and name the key
	''' column; each is marked IgnoreDataMember so it is not serialized.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "EMP_ITEMSISSUED"
		End Get
	End Property
	''' <summary>
	''' The setter goes through the empitemissuedno property, so PropertyModify and change tracking
	''' apply, and the Object is converted implicitly to Integer; a value that cannot convert throws
	''' InvalidCastException.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return empitemissuedno
		End Get
		Set(value As Object)
			empitemissuedno = value
		End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			' Must match the key name used in _Fields, _ToDictionary and the reader column lookup.
			Return "empitemissuedno"
		End Get
	End Property

	Private _empitemissuedno As Integer
  ''' <summary>Primary key</summary>
  <DataMember()> _
  Public Overridable Property empitemissuedno() As Integer
    Get
      Return _empitemissuedno
    End Get
    Set(ByVal value As Integer)
      ' Shared setter pattern: PropertyModify may replace the value before the comparison, so the
      ' stored field and the change notice reflect its result; assigning 5 over a stored 5 raises
      ' nothing.
      Dim changing as Boolean = FALSE
			value = PropertyModify("empitemissuedno", value)
      If _empitemissuedno <> value Then
        changing = TRUE
      End If
      If changing = True Then
        _empitemissuedno = value
				PropertyHasChanged("empitemissuedno")
      End If
    End Set
  End Property
	''' <summary>
	''' Text form of the key, for example "42" for key 42.
	''' </summary>
	Public ReadOnly Property empitemissuedno_NiceID() As String
		Get
			Return empitemissuedno.ToString()
		End Get
	End Property

  Private _branchno As Integer
  <DataMember()> _
  Public Overridable Property branchno() As Integer
    Get
      Return _branchno
    End Get
    Set(ByVal value As Integer)
      Dim changing as Boolean = FALSE
			value = PropertyModify("branchno", value)
      If _branchno <> value Then
        changing = TRUE
      End If
      If changing = True Then
        _branchno = value
				PropertyHasChanged("branchno")
      End If
    End Set
  End Property
	
  Private _dateissued As DateTime?
  <DataMember()> _
  Public Overridable Property dateissued() As DateTime?
    Get
      Return _dateissued
    End Get
    Set(ByVal value As DateTime?)
      Dim changing as Boolean = FALSE
			value = PropertyModify("dateissued", value)
      ' Nothing over Nothing is no change, Nothing over a date is a change, and otherwise Equals
      ' compares the two values, so a date against an empty field also counts as a change.
      If Not value.HasValue Then
        If _dateissued.HasValue Then
          changing = True
        End If
      ElseIf Not value.Equals(_dateissued) Then
        changing = True
      End If
      If changing = True Then
        _dateissued = value
				PropertyHasChanged("dateissued")
      End If
    End Set
  End Property

  Private _editdate As DateTime?
  <DataMember()> _
  Public Overridable Property editdate() As DateTime?
    Get
      Return _editdate
    End Get
    Set(ByVal value As DateTime?)
      Dim changing as Boolean = FALSE
			value = PropertyModify("editdate", value)
      If Not value.HasValue Then
        If _editdate.HasValue Then
          changing = True
        End If
      ElseIf Not value.Equals(_editdate) Then
        changing = True
      End If
      If changing = True Then
        _editdate = value
				PropertyHasChanged("editdate")
      End If
    End Set
  End Property

  Private _empno As integer?
  <DataMember()> _
  Public Overridable Property empno() As integer?
    Get
      Return _empno
    End Get
    Set(ByVal value As integer?)
      ' Comparing with False converts it to 0, so an empno of 0 is stored as Nothing (no
      ' employee); a Nothing value makes the comparison Nothing, which If treats as false.
      If value = FALSE Then
        value = Nothing
      End If
			Dim changing as Boolean = FALSE
      value = PropertyModify("empno", value)
      If Not value.HasValue Then
        If _empno.HasValue Then
          changing = True
        End If
      ElseIf Not value.Equals(_empno) Then
        changing = True
      End If
      ' The existence check runs only with a context set, a value present, the context not loading
      ' and __checkForeignExists on; clearing the key never checks. The exception is thrown before
      ' any field changes, so a failed set leaves the old key and cached Emp in place.
      If changing = True Then
        'ensure foreign exists \\
        If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (NOT _ddx._loading and __checkForeignExists = TRUE) AndAlso NOT _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
          Throw New DatabaseNotFoundException(String.Format( "EMPLOYEES #{0} Does Not Exist In Database [Emp_Itemsissued]", value))
        End If
        ' Drops the cached Employees so the next Emp access loads the record for the new key and
        ' never returns the one for the old key.
        _Emp = nothing
				_empno = value
				PropertyHasChanged("empno")
      End If
    End Set
  End Property

  ' created one-to-one object properties \\
  Private _Emp As Global.melredor.Employee.Employees = Nothing
	''' <summary>
	''' Hidden from JSON and the data contract but shown in designers. With no key it returns
	''' Nothing; when nothing is cached it calls loadEmp under __AutoLoad and throws otherwise.
	''' Under __AutoLoad with no context, loadEmp returns without loading, so this returns Nothing.
	''' </summary>
	<JsonIgnore(), Browsable(True), IgnoreDataMember()> _
  Public Overridable ReadOnly Property Emp() As Global.melredor.Employee.Employees
		Get
			if _empno.HasValue = FALSE then
				Return Nothing
			end If
      If _Emp is Nothing Then
				if __AutoLoad
					loadEmp()
				else
		      Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
				end if
      End If
      Return _Emp
    End Get
  End Property
	''' <summary>
	''' Returns Nothing when there is no employee; otherwise the key as text.
	''' </summary>
	Public ReadOnly Property empno_NiceID() As String
		Get
			If not empno.HasValue then
				Return Nothing
			end If
			dim pk as integer? = empno
			Return pk.ToString()
		End Get
	End Property
  ''' <summary>
  ''' Only reports whether an object is cached; it does not check that the object's key equals
  ''' _empno.
  ''' </summary>
  Public Function isloadedEmp() As Boolean
    If _Emp is Nothing Then
      Return False
    End If
    Return TRUE
  End Function
  Public Sub unloadEmp()
    _Emp = Nothing
  End Sub
  ''' <summary>
  ''' With no context it returns quietly under __AutoLoad and throws otherwise. With no key it
  ''' clears the cache. Otherwise it queries only when nothing is cached, reload is True or the
  ''' cached object's key differs from _empno, so a stale object left after a direct field write is
  ''' replaced. cached selects LoadCached instead of Load.
  ''' </summary>
  Public Sub loadEmp(Optional ByVal reload As Boolean = False, Optional cached As Boolean = FALSE)
  	Dim db as MelreDorContext = _ddx
		if db Is Nothing then
			if __AutoLoad then
				return
			end if
      Throw New Exception("_ddx DataContext not set - loadEmp")
		end if
    If _empno Is Nothing OrElse _empno.HasValue = false Then
      _Emp = Nothing
    else
		  If _Emp is nothing OrElse reload= True OrElse _Emp.__primarykey <> _empno Then
				if cached = TRUE then
					_Emp = db.LoadCached(Of Global.melredor.Employee.Employees)(_empno)
				Else
    			_Emp = db.Load(Of Global.melredor.Employee.Employees)(_empno)
				End If
		  End If							
    End If
  End Sub
  ''' <summary>
  ''' Sets the object and key together, writing _empno directly, so PropertyModify and the existence
  ''' check are skipped. For a non-Nothing object the notice depends only on the key: with _empno 7,
  ''' an object keyed 7 replaces the cache silently, while one keyed 9 sets _empno to 9 and raises
  ''' "empno". Passing Nothing always raises "empno", even when the key was already empty.
  ''' </summary>
  Public Sub setEmp(ByVal ob As Global.melredor.Employee.Employees)
    Dim changing As Boolean
    If isloadedEmp() Then
			' Reading Emp is safe here because isloadedEmp has just shown an object is cached, so
			' the getter neither loads nor throws.
			If Emp IsNot ob Then
				changing = True
			Else
				changing = FALSE
			End If
    Else
      changing = True
    End If
    _Emp = ob
 		If ob is Nothing Then
      _empno = Nothing
    Else
      ' primary key \\
      if _empno.HasValue AndAlso _empno = ob.__primarykey then
				changing = FALSE
			else
				' Convert.ToInt32 throws if the object's key cannot be read as an Integer.
				_empno = Convert.ToInt32(ob.__primarykey)
				changing = TRUE
			End If
    End If
    If changing = True Then
      PropertyHasChanged("empno")
    End If
  End Sub

  Private _items As String
  <DataMember()> _
  Public Overridable Property items() As String
    Get
      Return _items
    End Get
    Set(ByVal value As String)
      Dim changing as Boolean = FALSE
      ' Text over 80 characters is cut to 80 and flagged as a change even if the cut text equals
      ' the stored value, so the notice is still raised.
      If NOT value is nothing Andalso value.Length > 80
        value = value.Substring(0, 80)
        changing = TRUE
      End If
			value = PropertyModify("items", value)
      If value Is Nothing Then
        If _items IsNot Nothing Then
          changing = True
        End If
      ElseIf Not value.Equals(_items) Then
        changing = True
      End If
      If changing = True Then
        _items = value
				PropertyHasChanged("items")
      End If
    End Set
  End Property

  Private _nota As String
  <DataMember()> _
  Public Overridable Property nota() As String
    Get
      Return _nota
    End Get
    Set(ByVal value As String)
      Dim changing as Boolean = FALSE
      ' Same rule with a 250-character limit.
      If NOT value is nothing Andalso value.Length > 250
        value = value.Substring(0, 250)
        changing = TRUE
      End If
			value = PropertyModify("nota", value)
      If value Is Nothing Then
        If _nota IsNot Nothing Then
          changing = True
        End If
      ElseIf Not value.Equals(_nota) Then
        changing = True
      End If
      If changing = True Then
        _nota = value
				PropertyHasChanged("nota")
      End If
    End Set
  End Property

  Private _returndate As DateTime?
  <DataMember()> _
  Public Overridable Property returndate() As DateTime?
    Get
      Return _returndate
    End Get
    Set(ByVal value As DateTime?)
      Dim changing as Boolean = FALSE
			value = PropertyModify("returndate", value)
      If Not value.HasValue Then
        If _returndate.HasValue Then
          changing = True
        End If
      ElseIf Not value.Equals(_returndate) Then
        changing = True
      End If
      If changing = True Then
        _returndate = value
				PropertyHasChanged("returndate")
      End If
    End Set
  End Property

  Private _serverno As Integer
  <DataMember()> _
  Public Overridable Property serverno() As Integer
    Get
      Return _serverno
    End Get
    Set(ByVal value As Integer)
      Dim changing as Boolean = FALSE
			value = PropertyModify("serverno", value)
      If _serverno <> value Then
        changing = TRUE
      End If
      If changing = True Then
        _serverno = value
				PropertyHasChanged("serverno")
      End If
    End Set
  End Property
	
  Private _stockno As String
  <DataMember()> _
  Public Overridable Property stockno() As String
    Get
      Return _stockno
    End Get
    Set(ByVal value As String)
      Dim changing as Boolean = FALSE
      ' Same rule with a 60-character limit.
      If NOT value is nothing Andalso value.Length > 60
        value = value.Substring(0, 60)
        changing = TRUE
      End If
			value = PropertyModify("stockno", value)
      If value Is Nothing Then
        If _stockno IsNot Nothing Then
          changing = True
        End If
      ElseIf Not value.Equals(_stockno) Then
        changing = True
      End If
      If changing = True Then
        _stockno = value
				PropertyHasChanged("stockno")
      End If
    End Set
  End Property

  Private _useredit As Integer
  <DataMember()> _
  Public Overridable Property useredit() As Integer
    Get
      Return _useredit
    End Get
    Set(ByVal value As Integer)
      Dim changing as Boolean = FALSE
			value = PropertyModify("useredit", value)
      If _useredit <> value Then
        changing = TRUE
      End If
      If changing = True Then
        _useredit = value
				PropertyHasChanged("useredit")
      End If
    End Set
  End Property
	#End Region

  ''' <summary>
  ''' Name-to-type map handed to DDBase.SanitizeDictionary; besides the eleven columns it has an
  ''' "Emp" entry.
  ''' </summary>
  Private Overloads Shared Function _Fields() as Dictionary(Of String, Type)
		Dim dict as new Dictionary(Of String, Type)(11)
		dict.Add("empitemissuedno", GetType(Integer))
		dict.Add("branchno", GetType(Integer))
		dict.Add("dateissued", GetType(Nullable(Of DateTime)))
		dict.Add("editdate", GetType(Nullable(Of DateTime)))
		dict.Add("empno", GetType(Nullable(Of Integer)))
		dict.Add("Emp", GetType(Nullable(Of Integer)))
		dict.Add("items", GetType(String))
		dict.Add("nota", GetType(String))
		dict.Add("returndate", GetType(Nullable(Of DateTime)))
		dict.Add("serverno", GetType(Integer))
		dict.Add("stockno", GetType(String))
		dict.Add("useredit", GetType(Integer))
		Return dict
  End Function
  ''' <summary>
  ''' Passes this class's field map, so the sanitizing follows these types.
  ''' </summary>
  Public Overloads Shared Function _SanitizeDictionary(dict as Dictionary(Of String, Object)) AS Dictionary(Of String, Object)
    Return DDBase.SanitizeDictionary(_Fields(), dict)
  End Function

  ''' <summary>
  ''' Fill this instance properties from passed dictionary
  ''' </summary>
  Public Overloads Overrides Sub _FromDictionary(dict as Dictionary(Of String, Object), Optional Sanitize As Boolean = FALSE)
    ' Sanitizing is opt-in; by default the dictionary is read as given.
    If Sanitize Then
			dict = _SanitizeDictionary(dict)
    End If
    Dim o as Object  = nothing
    ' A missing key leaves its field unchanged, and DBNull becomes Nothing, which is 0 for Integer
    ' fields. Fields are set directly, so no PropertyModify, truncation, notice or existence check
    ' runs, and _Emp is not cleared when empno changes. Values convert implicitly from Object, so
    ' a value of an incompatible type throws at run time.
    If dict.TryGetValue("empitemissuedno", o) Then
      If o Is System.DBNull.Value
        _empitemissuedno = Nothing
      Else
        _empitemissuedno = o
      End If
    End If
    If dict.TryGetValue("branchno", o) Then
      If o Is System.DBNull.Value
        _branchno = Nothing
      Else
        _branchno = o
      End If
    End If
    If dict.TryGetValue("dateissued", o) Then
      If o Is System.DBNull.Value
        _dateissued = Nothing
      Else
        _dateissued = CType(o, DateTime?)
      End If
    End If
    If dict.TryGetValue("editdate", o) Then
      If o Is System.DBNull.Value
        _editdate = Nothing
      Else
        _editdate = CType(o, DateTime?)
      End If
    End If
    If dict.TryGetValue("empno", o) Then
      If o Is System.DBNull.Value
        _empno = Nothing
      Else
				_empno = CType(o, Integer?)
      End If
    End If
    If dict.TryGetValue("items", o) Then
      If o Is System.DBNull.Value
        _items = Nothing
      Else
        _items = o
      End If
    End If
    If dict.TryGetValue("nota", o) Then
      If o Is System.DBNull.Value
        _nota = Nothing
      Else
        _nota = o
      End If
    End If
    If dict.TryGetValue("returndate", o) Then
      If o Is System.DBNull.Value
        _returndate = Nothing
      Else
        _returndate = CType(o, DateTime?)
      End If
    End If
    If dict.TryGetValue("serverno", o) Then
      If o Is System.DBNull.Value
        _serverno = Nothing
      Else
        _serverno = o
      End If
    End If
    If dict.TryGetValue("stockno", o) Then
      If o Is System.DBNull.Value
        _stockno = Nothing
      Else
        _stockno = o
      End If
    End If
    If dict.TryGetValue("useredit", o) Then
      If o Is System.DBNull.Value
        _useredit = Nothing
      Else
        _useredit = o
      End If
    End If

  End Sub
  ''' <summary>
  ''' Exports the eleven backing fields under their column names, with empty nullables as Nothing
  ''' and without Emp; the result uses the keys _FromDictionary reads.
  ''' </summary>
  Public overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict as New Dictionary(Of String, Object)(11)
		dict.Add("empitemissuedno", _empitemissuedno)
		dict.Add("branchno", _branchno)
		dict.Add("dateissued", _dateissued)
		dict.Add("editdate", _editdate)
		dict.Add("empno", _empno)
		dict.Add("items", _items)
		dict.Add("nota", _nota)
		dict.Add("returndate", _returndate)
		dict.Add("serverno", _serverno)
		dict.Add("stockno", _stockno)
		dict.Add("useredit", _useredit)
    Return dict
  End Function
	''' <summary>
	''' Fill properties from SqlDataReader result from database
	''' </summary>
	Public Overloads Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx as Dictionary(Of string,Integer))
    ' colidx maps column name to ordinal, so absent columns are skipped and unchanged. IsDBNull is
    ' checked first because typed getters such as GetInt32 do not return nulls, and each getter
    ' expects the column to hold its type. Like _FromDictionary, this bypasses PropertyModify,
    ' change notices and string truncation.
    Dim idx as Integer = 0
    If colidx.TryGetValue("empitemissuedno", idx) Then
			If reader.IsDBNull(idx)
        _empitemissuedno = Nothing
      Else
      _empitemissuedno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("branchno", idx) Then
			If reader.IsDBNull(idx)
        _branchno = Nothing
      Else
      _branchno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("dateissued", idx) Then
			If reader.IsDBNull(idx)
        _dateissued = Nothing
      Else
      _dateissued = reader.GetDateTime(idx)
      End If
    End If
    If colidx.TryGetValue("editdate", idx) Then
			If reader.IsDBNull(idx)
        _editdate = Nothing
      Else
      _editdate = reader.GetDateTime(idx)
      End If
    End If
    ' _Emp is not reset here, so a previously cached Employees object stays until loadEmp sees its
    ' key differs.
    If colidx.TryGetValue("empno", idx) Then
			If reader.IsDBNull(idx)
        _empno = Nothing
      Else
      _empno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("items", idx) Then
			If reader.IsDBNull(idx)
        _items = Nothing
      Else
      _items = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("nota", idx) Then
			If reader.IsDBNull(idx)
        _nota = Nothing
      Else
      _nota = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("returndate", idx) Then
			If reader.IsDBNull(idx)
        _returndate = Nothing
      Else
      _returndate = reader.GetDateTime(idx)
      End If
    End If
    If colidx.TryGetValue("serverno", idx) Then
			If reader.IsDBNull(idx)
        _serverno = Nothing
      Else
      _serverno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("stockno", idx) Then
			If reader.IsDBNull(idx)
        _stockno = Nothing
      Else
      _stockno = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("useredit", idx) Then
			If reader.IsDBNull(idx)
        _useredit = Nothing
      Else
      _useredit = reader.GetInt32(idx)
      End If
    End If
	End Sub


End Class

End Namespace
