' Maps one row of the EMP_LEAVE_SICK table onto an object that inherits DDbase, with one private
' field and one property per column. Each column setter passes the new value through
' PropertyModify, compares it with the stored field, and only when it differs stores it and calls
' PropertyHasChanged. The nullable empno and usereditno columns each refer to a
' melredor.Employee.Employees record, which is fetched lazily through the _ddx context, cached,
' dropped when the number changes, and can also be set directly, which rewrites the number.
' _FromDictionary and _FromSQLReader write the private fields directly and bypass the setters,
' while _ToDictionary emits the same keys that _FromDictionary reads. Table metadata and the
' cached Employees objects are excluded from data contract serialization.
Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace DD.Employee
''' <summary>
''' EMP_LEAVE_SICK : 
''' </summary>
<System.Serializable()>  _
<System.Runtime.Serialization.DataContract()>  _
Public Class Emp_Leave_Sick
    Inherits DDbase
    
    ''' <summary>
    ''' Table metadata is marked IgnoreDataMember so that only column values appear in serialized
    ''' output.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>  _
    Public Overrides ReadOnly Property __table() As String 
        Get
            Return "EMP_LEAVE_SICK"
        End Get
    End Property
    
    <System.Runtime.Serialization.IgnoreDataMember()>  _
    Public Overrides Property __primarykey As Object
        Get
            Return sickno
        End Get
        Set(value As Object)
            ' The value goes through CInt and then the sickno setter, so change tracking applies;
            ' a value that CInt cannot convert throws.
            sickno = Cint(value)
        End Set
    End Property
    
    <System.Runtime.Serialization.IgnoreDataMember()>  _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' This name must match the "sickno" key used by the dictionary and reader loaders
            ' below.
            Return "sickno"
        End Get
    End Property
    
    
    Public ReadOnly Property sickno_NiceID() As String
        Get
        ' This is the plain string form of the key, for example 17 becomes "17".
        Return sickno.ToString()
        End Get
    End Property


    Private _sickno As integer
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property sickno() As integer
        Get
            Return _sickno
        End Get
      Set (ByVal Value As integer)
        Dim changed As Boolean = False
        ' PropertyModify may replace the incoming value before the comparison, and CInt converts
        ' its Object result back. Assigning the value already stored raises no PropertyHasChanged.
        Value = Cint(PropertyModify("sickno",Value))
                
        If _sickno <> Value  then 
          changed = True
        End If
        
        If changed Then
          _sickno = Value
          PropertyHasChanged("sickno")
        End If
      End Set
    End Property  
  
    
    Private _branchno As integer
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property branchno() As integer
        Get
            Return _branchno
        End Get
      Set (ByVal Value As integer)
        Dim changed As Boolean = False
        ' This setter follows the same pattern as sickno: the field is replaced and the change is
        ' reported only when the final value differs.
        Value = Cint(PropertyModify("branchno",Value))
                
        If _branchno <> Value  then 
          changed = True
        End If
        
        If changed Then
          _branchno = Value
          PropertyHasChanged("branchno")
        End If
      End Set
    End Property  
  
    
    Private _editdate As DateTime?
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property editdate() As DateTime?
        Get
            Return _editdate
        End Get
      Set (ByVal Value As DateTime?)
        Dim changed As Boolean = False
        Value = DirectCast(PropertyModify("editdate",Value),DateTime?)
                
        ' A null that replaces a value counts as a change, and null over null does not. Nullable
        ' Equals compares the wrapped DateTime, so assigning an equal date again raises nothing.
        If Not Value.HasValue Then
          If _editdate.HasValue Then changed = True
        Else
          If Not Value.Equals( _editdate ) Then changed = True
        End If
        If changed Then
          _editdate = Value
          PropertyHasChanged("editdate")
        End If
      End Set
    End Property  
  
    
    Private _empno As Integer?
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property empno() As Integer?
        Get
            Return _empno
        End Get
      Set (ByVal Value As Integer?)
        Dim changed As Boolean = False
        ' A zero empno is treated as "no employee", so 0 and Nothing both end up stored as null. A
        ' Nothing value compares to Nothing, which If treats as False, so null passes through.
        If (Value = 0) Then Value = Nothing
        Value = DirectCast(PropertyModify("empno",Value),Integer?)
                
        If Not Value.HasValue Then
          If _empno.HasValue Then changed = True
        Else
          If Not Value.Equals( _empno ) Then changed = True
        End If
        If changed Then
          ' The existence lookup runs only when a context is present, the value is not null, the
          ' context is not loading and __checkForeignExists is set. It throws before any field
          ' changes, so a missing employee leaves _empno and _Emp untouched.
          If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) then
              Throw new DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Leave_Sick]", Value )) 
          End If
          ' The cached record is dropped, so the next Emp read or loadEmp fetches the record for
          ' the new number rather than returning the old one.
          _Emp = Nothing
          _empno = Value
          PropertyHasChanged("empno")
        End If
      End Set
    End Property  
    
    
  
    ''' <summary>
    ''' This caches the related Employees record for empno. It is ignored by both JSON and data
    ''' contract serialization.
    ''' </summary>
    Private _Emp As melredor.Employee.Employees = Nothing
    <Browsable(True)>
    <JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> 
    Public Overridable ReadOnly Property Emp() As melredor.Employee.Employees
        Get
            ' With no empno the getter returns Nothing without using the context. Otherwise an
            ' empty cache triggers loadEmp when __AutoLoad is on, and an exception when it is off,
            ' so callers without auto-load must call loadEmp first. Under __AutoLoad with no
            ' context, loadEmp returns early and this getter yields Nothing.
            If Not _empno.HasValue Then Return Nothing
            If _Emp Is Nothing Then
                If __AutoLoad Then
                    loadEmp(False,False)
                Else
                    Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If
            
            Return _Emp
        End Get
    End Property

    Public ReadOnly Property empno_NiceID() As String 
        Get
            ' Nothing is returned for a null empno and the digits otherwise, for example 42
            ' becomes "42".
            If Not empno.HasValue Then Return Nothing
            Return empno.ToString()
        End Get
    End Property

  
    Public Function isloadedEmp() As Boolean
        ' This reports only whether an object is cached, not whether its key still matches _empno.
        If _emp Is Nothing Then Return False
        return True
    End Function
  
    Public Sub unloadEmp()
        _Emp = nothing
    End Sub
  
    
    ''' <summary>
    ''' reload forces a new fetch even when a matching record is cached. cached selects the
    ''' context's LoadCached instead of Load.
    ''' </summary>
    Public Sub loadEmp(Optional reload As Boolean = False, Optional cached as Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        ' Without a context, auto-load mode quietly leaves _Emp as it is, while explicit mode
        ' throws.
        If ddx Is Nothing Then
            If __AutoLoad Then 
                Exit Sub 
            Else
                Throw New Exception("_ddx DataContext not set - loadEmp")
            End If
        End If
        
        ' A null number clears any cached record, so Emp and isloadedEmp agree that there is no
        ' employee.
        If Not _empno.HasValue Then
            _Emp = Nothing
            Exit Sub
        End If


        ' A fetch happens when nothing is cached, a reload is requested, or the cached record's
        ' key differs from _empno. The last case covers _empno changed by _FromDictionary or
        ' _FromSQLReader, which do not clear _Emp.
        If _Emp Is Nothing OrElse reload OrElse _Emp.__primarykey <> _empno Then
            If cached Then
                _Emp = ddx.LoadCached (Of melredor.Employee.Employees)(_empno)
            Else
                _Emp = ddx.Load (Of melredor.Employee.Employees)(_empno)
            End If
        End If
        
    End Sub
  
    ''' <summary>
    ''' This assigns the object and its key together and skips PropertyModify and the existence
    ''' check. PropertyHasChanged("empno") fires only when the stored number changes or is cleared.
    ''' Passing Nothing always clears _empno and raises the event.
    ''' </summary>
    Public Sub setEmp(ob as melredor.Employee.Employees)
        Dim changed As Boolean
        If isloadedEmp() Then
            If Not Emp Is ob Then
              changed = True
            Else
              changed = False
            End If
        Else
          changed = True
        End If
        _Emp = ob
        If ob is Nothing Then
            _empno = Nothing
        Else
            ' If _empno already equals the object's key, swapping in a different object with the
            ' same key raises no event. For example, _empno 5 with a record keyed 5 leaves changed
            ' False.
            If _empno.HasValue AndAlso _empno = ob.__primarykey Then
                changed = false
            Else
                ' Convert.ToInt32 accepts any convertible key type boxed in __primarykey.
                _empno = Convert.Toint32(ob.__primarykey)
                changed = True
            End If
        End If
        
        if changed Then
            PropertyHasChanged("empno")
        End If
        
    End Sub
  
    
    Private _nota As String
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
      Set (ByVal Value As String)
        Dim changed As Boolean = False
        ' Text longer than 255 characters is cut to its first 255 characters before
        ' PropertyModify. The cut alone marks a change, so a 300-character value raises
        ' PropertyHasChanged even when its first 255 characters equal the stored text.
        If Value IsNot Nothing Andalso Value.Length > 255 Then
            value = Value.Substring(0,255)
            changed = True
        End If
        Value = Ctype(PropertyModify("nota",Value),String)
                
        if Value Is Nothing Then
            If _nota IsNot Nothing Then changed = True
        Else
            ' String.Equals is an ordinal, case-sensitive comparison, so "Abc" replacing "abc"
            ' counts as a change.
            If Not String.Equals(Value, _nota) Then changed = True
        End If
        If changed Then
          _nota = Value
          PropertyHasChanged("nota")
        End If
      End Set
    End Property  
  
    
    Private _serverno As integer
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property serverno() As integer
        Get
            Return _serverno
        End Get
      Set (ByVal Value As integer)
        Dim changed As Boolean = False
        ' This setter follows the same compare-then-notify pattern as sickno.
        Value = Cint(PropertyModify("serverno",Value))
                
        If _serverno <> Value  then 
          changed = True
        End If
        
        If changed Then
          _serverno = Value
          PropertyHasChanged("serverno")
        End If
      End Set
    End Property  
  
    
    Private _sickdays As Decimal
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property sickdays() As Decimal
        Get
            Return _sickdays
        End Get
      Set (ByVal Value As Decimal)
        Dim changed As Boolean = False
        ' Outside context loading, values are clamped to the range returned by
        ' MaxValuePrecisionScale(8,2) and MinValuePrecisionScale(8,2) before PropertyModify sees
        ' them. During loading they are kept as given.
        If Value > MaxValuePrecisionScale(8,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
            Value = MaxValuePrecisionScale(8,2)
        End If
        
        If Value < MinValuePrecisionScale(8,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
            Value = MinValuePrecisionScale(8,2)
        End If
        
        ' The change check uses the clamped value, so assigning an over-range number when the
        ' maximum is already stored raises no event.
        Value = CDec(PropertyModify("sickdays",Value))
                
        If _sickdays <> Value  then 
          changed = True
        End If
        
        If changed Then
          _sickdays = Value
          PropertyHasChanged("sickdays")
        End If
      End Set
    End Property  
  
    
    Private _sickfrom As DateTime?
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property sickfrom() As DateTime?
        Get
            Return _sickfrom
        End Get
      Set (ByVal Value As DateTime?)
        Dim changed As Boolean = False
        ' The nullable date comparison works the same way as for editdate.
        Value = DirectCast(PropertyModify("sickfrom",Value),DateTime?)
                
        If Not Value.HasValue Then
          If _sickfrom.HasValue Then changed = True
        Else
          If Not Value.Equals( _sickfrom ) Then changed = True
        End If
        If changed Then
          _sickfrom = Value
          PropertyHasChanged("sickfrom")
        End If
      End Set
    End Property  
  
    
    Private _sickto As DateTime?
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property sickto() As DateTime?
        Get
            Return _sickto
        End Get
      Set (ByVal Value As DateTime?)
        Dim changed As Boolean = False
        ' sickto is stored and compared independently of sickfrom, and no ordering between the two
        ' dates is enforced here.
        Value = DirectCast(PropertyModify("sickto",Value),DateTime?)
                
        If Not Value.HasValue Then
          If _sickto.HasValue Then changed = True
        Else
          If Not Value.Equals( _sickto ) Then changed = True
        End If
        If changed Then
          _sickto = Value
          PropertyHasChanged("sickto")
        End If
      End Set
    End Property  
  
    
    Private _usereditno As Integer?
    
    <System.Runtime.Serialization.DataMember()>  _
    Public Overridable Property usereditno() As Integer?
        Get
            Return _usereditno
        End Get
      Set (ByVal Value As Integer?)
        Dim changed As Boolean = False
        ' As with empno, zero is normalised to null before PropertyModify.
        If (Value = 0) Then Value = Nothing
        Value = DirectCast(PropertyModify("usereditno",Value),Integer?)
                
        If Not Value.HasValue Then
          If _usereditno.HasValue Then changed = True
        Else
          If Not Value.Equals( _usereditno ) Then changed = True
        End If
        If changed Then
          ' The existence check is the same as for empno, against the Employees table, with the
          ' same conditions and the same throw-before-change behaviour.
          If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) then
              Throw new DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Leave_Sick]", Value )) 
          End If
          ' Dropping the cached Useredit forces a fetch for the new number on next access.
          _Useredit = Nothing
          _usereditno = Value
          PropertyHasChanged("usereditno")
        End If
      End Set
    End Property  
    
    
  
    ''' <summary>
    ''' This caches the second Employees record, the one referenced by usereditno, and is excluded
    ''' from serialization.
    ''' </summary>
    Private _Useredit As melredor.Employee.Employees = Nothing
    <Browsable(True)>
    <JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> 
    Public Overridable ReadOnly Property Useredit() As melredor.Employee.Employees
        Get
            ' The getter has the same lazy-load rules as Emp: null number gives Nothing, and
            ' otherwise it auto-loads or throws.
            If Not _usereditno.HasValue Then Return Nothing
            If _Useredit Is Nothing Then
                If __AutoLoad Then
                    loadUseredit(False,False)
                Else
                    Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
                End If
            End If
            
            Return _Useredit
        End Get
    End Property

    Public ReadOnly Property usereditno_NiceID() As String 
        Get
            ' Nothing is returned for a null usereditno and the digits otherwise.
            If Not usereditno.HasValue Then Return Nothing
            Return usereditno.ToString()
        End Get
    End Property

  
    Public Function isloadedUseredit() As Boolean
        If _Useredit Is Nothing Then Return False
        return True
    End Function
  
    Public Sub unloadUseredit()
        _Useredit = nothing
    End Sub
  
    
    ''' <summary>
    ''' This works like loadEmp but reads _usereditno and fills _Useredit.
    ''' </summary>
    Public Sub loadUseredit(Optional reload As Boolean = False, Optional cached as Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then 
                Exit Sub 
            Else
                Throw New Exception("_ddx DataContext not set - loadUseredit")
            End If
        End If
        
        If Not _usereditno.HasValue Then
            _Useredit = Nothing
            Exit Sub
        End If


        ' A refetch happens when the cache is empty, a reload is asked, or the cached record's key
        ' no longer matches _usereditno.
        If _Useredit Is Nothing OrElse reload OrElse _Useredit.__primarykey <> _usereditno Then
            If cached Then
                _Useredit = ddx.LoadCached (Of melredor.Employee.Employees)(_usereditno)
            Else
                _Useredit = ddx.Load (Of melredor.Employee.Employees)(_usereditno)
            End If
        End If
        
    End Sub
  
    ''' <summary>
    ''' This works like setEmp for the usereditno column, notifying under the name "usereditno" and
    ''' bypassing PropertyModify and the existence check.
    ''' </summary>
    Public Sub setUseredit(ob as melredor.Employee.Employees)
        Dim changed As Boolean
        If isloadedUseredit() Then
            If Not Useredit Is ob Then
              changed = True
            Else
              changed = False
            End If
        Else
          changed = True
        End If
        _Useredit = ob
        If ob is Nothing Then
            _usereditno = Nothing
        Else
            ' The same key keeps changed False even if a different object instance was passed.
            If _usereditno.HasValue AndAlso _usereditno = ob.__primarykey Then
                changed = false
            Else
                _usereditno = Convert.Toint32(ob.__primarykey)
                changed = True
            End If
        End If
        
        if changed Then
            PropertyHasChanged("usereditno")
        End If
        
    End Sub
  
   ''' <summary>
   ''' Each call builds the name-to-type table that SanitizeDictionary uses for this class. Twelve
   ''' entries are added, so the dictionary grows past its initial capacity of 10.
   ''' </summary>
   Private Shared Function _Fields() As Dictionary(Of String,Type)
        Dim dict As New Dictionary(Of String,Type)(10)
        
        dict.Add("sickno",GetType(integer))
        dict.Add("branchno",GetType(integer))
        dict.Add("editdate",GetType(DateTime?))
        dict.Add("empno",GetType(Integer?))
        dict.Add("Emp",GetType(Integer?))
        dict.Add("nota",GetType(string))
        dict.Add("serverno",GetType(integer))
        dict.Add("sickdays",GetType(Decimal))
        dict.Add("sickfrom",GetType(DateTime?))
        dict.Add("sickto",GetType(DateTime?))
        dict.Add("useredit",GetType(Integer?))
        dict.Add("Useredit",GetType(Integer?))
        
        return dict
    End Function

    Public Shared Function _SanitizeDictionary(dict as Dictionary(Of String,object)) As Dictionary(Of String,Object)
        ' A fresh _Fields table is built on every call, since _Fields returns a new dictionary
        ' each time.
        Return SanitizeDictionary(_Fields, dict)
    End Function
  
    ''' <summary>
    ''' Only keys present in dict are applied, and missing keys leave their fields unchanged. Fields
    ''' are written directly, so PropertyModify, truncation, clamping, existence checks and
    ''' PropertyHasChanged are all skipped, and cached _Emp and _Useredit are not cleared.
    ''' </summary>
    Public Overrides Sub _FromDictionary (dict As Dictionary(Of String,object),Optional sanitize as Boolean = false )
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim value as object = Nothing
        If dict.TryGetValue("sickno",value) Then
            If value Is DBNull.Value Then
                ' Assigning Nothing to an Integer stores 0, so DBNull in a non-nullable column
                ' reads back as zero.
                _sickno = Nothing
            Else
                _sickno = CInt(value)
            End If
        End If
        If dict.TryGetValue("branchno",value) Then
            If value Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CInt(value)
            End If
        End If
        If dict.TryGetValue("editdate",value) Then
            If value Is DBNull.Value Then
                _editdate = Nothing
            Else
                ' DirectCast needs a boxed DateTime (or Nothing); a date held as a string throws
                ' InvalidCastException.
                _editdate = DirectCast(value,DateTime?)
            End If
        End If
        If dict.TryGetValue("empno",value) Then
            If value Is DBNull.Value Then
                _empno = Nothing
            Else
                ' The value must be a boxed Integer, because DirectCast does not widen or narrow
                ' other numeric types.
                _empno = DirectCast(value,Integer?)
            End If
        End If
        If dict.TryGetValue("nota",value) Then
            If value Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CStr(value)
            End If
        End If
        If dict.TryGetValue("serverno",value) Then
            If value Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = CInt(value)
            End If
        End If
        If dict.TryGetValue("sickdays",value) Then
            If value Is DBNull.Value Then
                ' DBNull leaves sickdays at 0, and no range cap is applied on this path.
                _sickdays = Nothing
            Else
                _sickdays = CDec(value)
            End If
        End If
        If dict.TryGetValue("sickfrom",value) Then
            If value Is DBNull.Value Then
                _sickfrom = Nothing
            Else
                _sickfrom = DirectCast(value,DateTime?)
            End If
        End If
        If dict.TryGetValue("sickto",value) Then
            If value Is DBNull.Value Then
                _sickto = Nothing
            Else
                _sickto = DirectCast(value,DateTime?)
            End If
        End If
        ' The usereditno field is read from the key "useredit", matching the column name used by
        ' _ToDictionary and _FromSQLReader.
        If dict.TryGetValue("useredit",value) Then
            If value Is DBNull.Value Then
                _usereditno = Nothing
            Else
                _usereditno = DirectCast(value,Integer?)
            End If
        End If
        
    End Sub

    ''' <summary>
    ''' This writes the same ten keys that _FromDictionary reads, so a round trip restores every
    ''' column. Null nullable fields are added as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String,object)
        Dim dict As New Dictionary(Of String,object)(10)
        
        dict.Add("sickno",_sickno)
        dict.Add("branchno",_branchno)
        dict.Add("editdate",_editdate)
        dict.Add("empno",_empno)
        dict.Add("nota",_nota)
        dict.Add("serverno",_serverno)
        dict.Add("sickdays",_sickdays)
        dict.Add("sickfrom",_sickfrom)
        dict.Add("sickto",_sickto)
        dict.Add("useredit",_usereditno)
        
        return dict
    End Function
  
    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns absent from it are skipped. The
    ''' typed getters require the database column types to match, for example GetInt32 on an integer
    ''' column.
    ''' </summary>
    Public Overrides Sub _FromSQLReader (reader as System.Data.IDataReader, colidx As Dictionary(Of String,Integer) )
        Dim idx as Integer = 0
        If colidx.TryGetValue("sickno",idx) Then
            If reader.IsDBNull(idx) Then
                _sickno = Nothing
            Else
                _sickno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("branchno",idx) Then
            If reader.IsDBNull(idx) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("editdate",idx) Then
            If reader.IsDBNull(idx) Then
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("empno",idx) Then
            If reader.IsDBNull(idx) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("nota",idx) Then
            If reader.IsDBNull(idx) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("serverno",idx) Then
            If reader.IsDBNull(idx) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("sickdays",idx) Then
            If reader.IsDBNull(idx) Then
                _sickdays = Nothing
            Else
                ' Values above MaxValuePrecisionScale(8,2) are capped here whether or not the
                ' context is loading, but no lower bound is applied, unlike the sickdays setter.
                _sickdays = Math.Min(reader.GetDecimal(idx),MaxValuePrecisionScale(8,2))
            End If
        End If
        If colidx.TryGetValue("sickfrom",idx) Then
            If reader.IsDBNull(idx) Then
                _sickfrom = Nothing
            Else
                _sickfrom = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("sickto",idx) Then
            If reader.IsDBNull(idx) Then
                _sickto = Nothing
            Else
                _sickto = reader.GetDateTime(idx)
            End If
        End If
        ' The database column is named "useredit", while the property is usereditno.
        If colidx.TryGetValue("useredit",idx) Then
            If reader.IsDBNull(idx) Then
                _usereditno = Nothing
            Else
                _usereditno = reader.GetInt32(idx)
            End If
        End If
        
    End Sub

End Class
End Namespace
