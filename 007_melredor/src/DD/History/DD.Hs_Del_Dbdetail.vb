' Maps one row of the HS_DEL_DBDETAIL table onto a change-tracked object built on DDbase. Every
' public setter follows the same pipeline. It first bounds the incoming value: strings are cut to
' 255 characters, and decimals are clamped to a precision-12, scale-2 range unless a load is in
' progress. It then passes the value through PropertyModify, and it stores the result and calls
' PropertyHasChanged only when that result differs from the stored field. Loading works the other
' way round: _FromSQLReader and _FromDictionary write the private fields directly, so they raise
' no change notifications. _ToDictionary writes the same fields back out under the column keys
' that _Fields lists.
Imports melredor.DD.Base

Namespace DD.History
''' <summary>
''' Both serialization styles are declared: DataContract serialization covers only the properties
''' marked DataMember, while Serializable covers the private fields.
''' </summary>
<Serializable>
<System.Runtime.Serialization.DataContract()> _
Public Class Hs_Del_Dbdetail
  Inherits DDbase

  ''' <summary>
  ''' Backing fields hold the stored values, and the properties read them directly; only the setters
  ''' apply bounds and change tracking. Integer and Decimal fields start at 0, and String and Date?
  ''' fields start as Nothing, until a load or setter assigns them.
  ''' </summary>
  Private _dbdetailno As Integer
  Private _allocated As String
  Private _allocationnote As String
  Private _allocations As Decimal
  Private _auditno As Integer
  Private _bdreftype As String
  Private _branchno As Integer
  Private _clerkno As Integer
  Private _credit As Decimal
  Private _custno As Integer
  Private _dbdate As Date?
  Private _debit As Decimal
  Private _description As String
  Private _docrefno As Integer
  Private _editdate As Date?
  Private _empno As Integer
  ''' <summary>
  ''' Change tracking refers to this field by the property name "module_", but _Fields, both
  ''' dictionary methods and the reader use the column key "module".
  ''' </summary>
  Private _module_ As String
  Private _nota As String
  Private _orderno As String
  Private _reference As String
  Private _serverno As Integer
  Private _useredit As Integer
  Private _vatno As Integer
  Private _projectno As Integer
  Private _c_modified As Date?

  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __table() As String
    Get
      ' Returned verbatim; the keys in _Fields are the columns of this table.
      Return "HS_DEL_DBDETAIL"
    End Get
  End Property

  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides Property __primarykey As Object
    Get
      ' The key is the dbdetailno value itself. Reading returns a boxed Integer, and writing goes
      ' through the dbdetailno setter, so PropertyModify runs and PropertyHasChanged is raised on
      ' a real change.
      Return dbdetailno
    End Get
    Set(value As Object)
      ' CInt follows VB conversion rules: a boxed Integer or the string "17" gives 17, Nothing
      ' gives 0, and non-numeric text throws InvalidCastException.
      dbdetailno = CInt(value)
    End Set
  End Property

  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __pkcolname() As String
    Get
      ' Must match the key spelled dbdetailno in _Fields, both dictionary methods and
      ' _FromSQLReader.
      Return "dbdetailno"
    End Get
  End Property

  'This is usefull for data bindings when we have a primary key and the secondary
  ' 'showname' property.
  Public ReadOnly Property dbdetailno_NiceID As String
    Get
      ' An unset key reads as "0", because the field defaults to 0 rather than Nothing.
      Return dbdetailno.ToString
    End Get
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property dbdetailno As Integer
    Get
      Return _dbdetailno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      ' PropertyModify runs before the comparison, so whatever it returns is the value that is
      ' compared and stored; if it returns the current value, the setter does nothing.
      value = PropertyModify("dbdetailno", value)
      ' Equal values stop here, so assigning the same key twice raises PropertyHasChanged only
      ' once.
      If _dbdetailno <> value Then
        changed = True
      End If
      If changed Then
        _dbdetailno = value
        PropertyHasChanged("dbdetailno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property allocated As String
    Get
      Return _allocated
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      ' Strings longer than 255 characters are cut before anything else; a 300-character input
      ' keeps its first 255 characters. changed is forced True at this point, so
      ' PropertyHasChanged fires for any over-long input, even when the cut text equals the stored
      ' value.
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      ' PropertyModify receives the already cut text, and its result is not cut again.
      value = PropertyModify("allocated", value)
      ' Nothing is tested separately because calling Equals on Nothing would throw. Nothing over
      ' Nothing is no change, but an empty string over Nothing is a change, because Equals is
      ' ordinal and treats the two as different.
      If value Is Nothing Then
        If _allocated IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_allocated) Then
        changed = True
      End If
      If changed Then
        ' The field is written before PropertyHasChanged, so anything reading the property during
        ' that call sees the new value.
        _allocated = value
        PropertyHasChanged("allocated")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property allocationnote As String
    Get
      Return _allocationnote
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("allocationnote", value)
      If value Is Nothing Then
        If _allocationnote IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_allocationnote) Then
        changed = True
      End If
      If changed Then
        _allocationnote = value
        PropertyHasChanged("allocationnote")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property allocations As Decimal
    Get
      Return _allocations
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      ' Out-of-range decimals are clamped to the limits Main returns for precision 12 and scale 2,
      ' but only when no load is running. If _ddx is set and _ddx._loading is True, the value
      ' passes unclamped to PropertyModify; if _ddx is Nothing, the clamp always applies.
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      ' A value below the minimum is raised to it under the same loading rule, so outside a load
      ' both limits hold on the value handed to PropertyModify.
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = PropertyModify("allocations", value)
      ' Decimal comparison ignores trailing zeros: with 5.00 stored, assigning 5.0 counts as
      ' equal, so nothing is written and the stored value keeps scale 5.00.
      If _allocations <> value Then
        changed = True
      End If
      If changed Then
        _allocations = value
        PropertyHasChanged("allocations")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property auditno As Integer
    Get
      Return _auditno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      ' Integers get no bounds, so any Int32 reaches PropertyModify; the auditno, branchno,
      ' clerkno, custno, docrefno, empno, serverno, useredit, vatno and projectno setters all
      ' follow this same pattern.
      value = PropertyModify("auditno", value)
      If _auditno <> value Then
        changed = True
      End If
      If changed Then
        _auditno = value
        PropertyHasChanged("auditno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property bdreftype As String
    Get
      Return _bdreftype
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("bdreftype", value)
      If value Is Nothing Then
        If _bdreftype IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_bdreftype) Then
        changed = True
      End If
      If changed Then
        _bdreftype = value
        PropertyHasChanged("bdreftype")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property branchno As Integer
    Get
      Return _branchno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      value = PropertyModify("branchno", value)
      If _branchno <> value Then
        changed = True
      End If
      If changed Then
        _branchno = value
        PropertyHasChanged("branchno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property clerkno As Integer
    Get
      Return _clerkno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      value = PropertyModify("clerkno", value)
      If _clerkno <> value Then
        changed = True
      End If
      If changed Then
        _clerkno = value
        PropertyHasChanged("clerkno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property credit As Decimal
    Get
      Return _credit
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      ' Clamped to the same precision-12, scale-2 limits as allocations, with the same exception
      ' while loading.
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = PropertyModify("credit", value)
      If _credit <> value Then
        changed = True
      End If
      If changed Then
        _credit = value
        PropertyHasChanged("credit")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property custno As Integer
    Get
      Return _custno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      value = PropertyModify("custno", value)
      If _custno <> value Then
        changed = True
      End If
      If changed Then
        _custno = value
        PropertyHasChanged("custno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property dbdate As Date?
    Get
      Return _dbdate
    End Get
    Set(value As Date?)
      Dim changed As Boolean = False
      ' Nullable dates are compared by HasValue first. Two dates that both have values are equal
      ' when their DateTime ticks match, so the same instant with a different DateTime.Kind counts
      ' as unchanged.
      value = PropertyModify("dbdate", value)
      If Not value.HasValue Then
        If _dbdate.HasValue Then
          changed = True
        End If
      ElseIf Not value.Equals(_dbdate) Then
        changed = True
      End If
      If changed Then
        _dbdate = value
        PropertyHasChanged("dbdate")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property debit As Decimal
    Get
      Return _debit
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      ' Clamped like credit and allocations before PropertyModify sees it.
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = PropertyModify("debit", value)
      If _debit <> value Then
        changed = True
      End If
      If changed Then
        _debit = value
        PropertyHasChanged("debit")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property description As String
    Get
      Return _description
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("description", value)
      If value Is Nothing Then
        If _description IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_description) Then
        changed = True
      End If
      If changed Then
        _description = value
        PropertyHasChanged("description")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property docrefno As Integer
    Get
      Return _docrefno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      value = PropertyModify("docrefno", value)
      If _docrefno <> value Then
        changed = True
      End If
      If changed Then
        _docrefno = value
        PropertyHasChanged("docrefno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property editdate As Date?
    Get
      Return _editdate
    End Get
    Set(value As Date?)
      Dim changed As Boolean = False
      ' Same nullable comparison as dbdate: setting Nothing over Nothing raises nothing.
      value = PropertyModify("editdate", value)
      If Not value.HasValue Then
        If _editdate.HasValue Then
          changed = True
        End If
      ElseIf Not value.Equals(_editdate) Then
        changed = True
      End If
      If changed Then
        _editdate = value
        PropertyHasChanged("editdate")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property empno As Integer
    Get
      Return _empno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      value = PropertyModify("empno", value)
      If _empno <> value Then
        changed = True
      End If
      If changed Then
        _empno = value
        PropertyHasChanged("empno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property module_ As String
    Get
      Return _module_
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      ' The name given to PropertyModify and PropertyHasChanged here is "module_", not the column
      ' key "module".
      value = PropertyModify("module_", value)
      If value Is Nothing Then
        If _module_ IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_module_) Then
        changed = True
      End If
      If changed Then
        _module_ = value
        PropertyHasChanged("module_")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property nota As String
    Get
      Return _nota
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("nota", value)
      If value Is Nothing Then
        If _nota IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_nota) Then
        changed = True
      End If
      If changed Then
        _nota = value
        PropertyHasChanged("nota")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property orderno As String
    Get
      Return _orderno
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("orderno", value)
      If value Is Nothing Then
        If _orderno IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_orderno) Then
        changed = True
      End If
      If changed Then
        _orderno = value
        PropertyHasChanged("orderno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property reference As String
    Get
      Return _reference
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("reference", value)
      If value Is Nothing Then
        If _reference IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_reference) Then
        changed = True
      End If
      If changed Then
        _reference = value
        PropertyHasChanged("reference")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property serverno As Integer
    Get
      Return _serverno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      value = PropertyModify("serverno", value)
      If _serverno <> value Then
        changed = True
      End If
      If changed Then
        _serverno = value
        PropertyHasChanged("serverno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property useredit As Integer
    Get
      Return _useredit
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      value = PropertyModify("useredit", value)
      If _useredit <> value Then
        changed = True
      End If
      If changed Then
        _useredit = value
        PropertyHasChanged("useredit")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property vatno As Integer
    Get
      Return _vatno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      value = PropertyModify("vatno", value)
      If _vatno <> value Then
        changed = True
      End If
      If changed Then
        _vatno = value
        PropertyHasChanged("vatno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property projectno As Integer
    Get
      Return _projectno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      value = PropertyModify("projectno", value)
      If _projectno <> value Then
        changed = True
      End If
      If changed Then
        _projectno = value
        PropertyHasChanged("projectno")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMember()> Public Overridable Property c_modified As Date?
    Get
      Return _c_modified
    End Get
    Set(value As Date?)
      Dim changed As Boolean = False
      ' Same nullable comparison as dbdate and editdate.
      value = PropertyModify("c_modified", value)
      If Not value.HasValue Then
        If _c_modified.HasValue Then
          changed = True
        End If
      ElseIf Not value.Equals(_c_modified) Then
        changed = True
      End If
      If changed Then
        _c_modified = value
        PropertyHasChanged("c_modified")
      End If
    End Set
  End Property


  'Metadata about the fields. It lists all DB-columns in the table in which
  ' we persist the data
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    ' A new map is built on every call, with capacity 25 for the 25 columns added below. A new
    ' column needs an entry here and the same key in _FromDictionary, _ToDictionary and
    ' _FromSQLReader, or the paths stop covering the same columns.
    Dim f As New Dictionary(Of String, Type)(25)
    f("dbdetailno") = GetType(Integer)
    f("allocated") = GetType(String)
    f("allocationnote") = GetType(String)
    f("allocations") = GetType(Decimal)
    f("auditno") = GetType(Integer)
    f("bdreftype") = GetType(String)
    f("branchno") = GetType(Integer)
    f("clerkno") = GetType(Integer)
    f("credit") = GetType(Decimal)
    f("custno") = GetType(Integer)
    ' Date columns are recorded as Date?, because they can load as empty, whereas NULL in an
    ' Integer or Decimal column loads as 0.
    f("dbdate") = GetType(Date?)
    f("debit") = GetType(Decimal)
    f("description") = GetType(String)
    f("docrefno") = GetType(Integer)
    f("editdate") = GetType(Date?)
    f("empno") = GetType(Integer)
    ' The key is the column name "module"; the property is module_.
    f("module") = GetType(String)
    f("nota") = GetType(String)
    f("orderno") = GetType(String)
    f("reference") = GetType(String)
    f("serverno") = GetType(Integer)
    f("useredit") = GetType(Integer)
    f("vatno") = GetType(Integer)
    f("projectno") = GetType(Integer)
    f("c_modified") = GetType(Date?)
    Return f
  End Function

  Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    ' Sanitizing is delegated to SanitizeDictionary from DDbase, together with the column map that
    ' _Fields builds fresh.
    Return SanitizeDictionary(_Fields, dict)
  End Function

  'Used for serialization and strongly typed dictionaries
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    ' Sanitizing happens only when asked for; otherwise the dictionary is read as given.
    If sanitize Then
      dict = _SanitizeDictionary(dict)
    End If
    ' v is reused for every key, and TryGetValue overwrites it each time. A key that is absent
    ' leaves its field untouched, so a partial dictionary updates only the columns it names.
    Dim v As Object = Nothing
    If dict.TryGetValue("dbdetailno", v) Then
      ' DBNull becomes 0 for numeric fields and Nothing for strings and dates. Fields are written
      ' directly, so no truncation, clamping, PropertyModify or PropertyHasChanged happens on this
      ' path.
      If v Is DBNull.Value Then
        _dbdetailno = 0
      Else
        ' Object-to-Integer relies on VB implicit conversion: a boxed Long 42 or the string "42"
        ' becomes 42. A non-numeric value throws InvalidCastException, and any fields assigned
        ' earlier in this method keep their new values.
        _dbdetailno = v
      End If
    End If
    If dict.TryGetValue("allocated", v) Then
      If v Is DBNull.Value Then
        _allocated = Nothing
      Else
        _allocated = v
      End If
    End If
    If dict.TryGetValue("allocationnote", v) Then
      If v Is DBNull.Value Then
        _allocationnote = Nothing
      Else
        _allocationnote = v
      End If
    End If
    If dict.TryGetValue("allocations", v) Then
      If v Is DBNull.Value Then
        _allocations = 0
      Else
        ' Decimals arriving through a dictionary are stored as given, with no clamp applied on
        ' this path.
        _allocations = v
      End If
    End If
    If dict.TryGetValue("auditno", v) Then
      If v Is DBNull.Value Then
        _auditno = 0
      Else
        _auditno = v
      End If
    End If
    If dict.TryGetValue("bdreftype", v) Then
      If v Is DBNull.Value Then
        _bdreftype = Nothing
      Else
        _bdreftype = v
      End If
    End If
    If dict.TryGetValue("branchno", v) Then
      If v Is DBNull.Value Then
        _branchno = 0
      Else
        _branchno = v
      End If
    End If
    If dict.TryGetValue("clerkno", v) Then
      If v Is DBNull.Value Then
        _clerkno = 0
      Else
        _clerkno = v
      End If
    End If
    If dict.TryGetValue("credit", v) Then
      If v Is DBNull.Value Then
        _credit = 0
      Else
        _credit = v
      End If
    End If
    If dict.TryGetValue("custno", v) Then
      If v Is DBNull.Value Then
        _custno = 0
      Else
        _custno = v
      End If
    End If
    If dict.TryGetValue("dbdate", v) Then
      If v Is DBNull.Value Then
        _dbdate = Nothing
      Else
        ' A plain Nothing, as distinct from DBNull, also gives an empty Date?, and that is what
        ' _ToDictionary writes for an unset date, so a round trip keeps the date empty.
        _dbdate = v
      End If
    End If
    If dict.TryGetValue("debit", v) Then
      If v Is DBNull.Value Then
        _debit = 0
      Else
        _debit = v
      End If
    End If
    If dict.TryGetValue("description", v) Then
      If v Is DBNull.Value Then
        _description = Nothing
      Else
        _description = v
      End If
    End If
    If dict.TryGetValue("docrefno", v) Then
      If v Is DBNull.Value Then
        _docrefno = 0
      Else
        _docrefno = v
      End If
    End If
    If dict.TryGetValue("editdate", v) Then
      If v Is DBNull.Value Then
        _editdate = Nothing
      Else
        _editdate = v
      End If
    End If
    If dict.TryGetValue("empno", v) Then
      If v Is DBNull.Value Then
        _empno = 0
      Else
        _empno = v
      End If
    End If
    ' Read under "module" to match _Fields and _ToDictionary.
    If dict.TryGetValue("module", v) Then
      If v Is DBNull.Value Then
        _module_ = Nothing
      Else
        _module_ = v
      End If
    End If
    If dict.TryGetValue("nota", v) Then
      If v Is DBNull.Value Then
        _nota = Nothing
      Else
        _nota = v
      End If
    End If
    If dict.TryGetValue("orderno", v) Then
      If v Is DBNull.Value Then
        _orderno = Nothing
      Else
        _orderno = v
      End If
    End If
    If dict.TryGetValue("reference", v) Then
      If v Is DBNull.Value Then
        _reference = Nothing
      Else
        _reference = v
      End If
    End If
    If dict.TryGetValue("serverno", v) Then
      If v Is DBNull.Value Then
        _serverno = 0
      Else
        _serverno = v
      End If
    End If
    If dict.TryGetValue("useredit", v) Then
      If v Is DBNull.Value Then
        _useredit = 0
      Else
        _useredit = v
      End If
    End If
    If dict.TryGetValue("vatno", v) Then
      If v Is DBNull.Value Then
        _vatno = 0
      Else
        _vatno = v
      End If
    End If
    If dict.TryGetValue("projectno", v) Then
      If v Is DBNull.Value Then
        _projectno = 0
      Else
        _projectno = v
      End If
    End If
    If dict.TryGetValue("c_modified", v) Then
      If v Is DBNull.Value Then
        _c_modified = Nothing
      Else
        _c_modified = v
      End If
    End If
  End Sub


  'Used for serialization and strongly typed dictionaries
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    ' Exports the raw fields under the column keys, with capacity 25 for the 25 entries, and
    ' PropertyModify is not involved. Unset strings and dates are written as Nothing rather than
    ' DBNull, while numeric fields, being value types, are always present and are 0 when unset.
    Dim dict As New Dictionary(Of String, Object)(25)
    dict("dbdetailno") = _dbdetailno
    dict("allocated") = _allocated
    dict("allocationnote") = _allocationnote
    dict("allocations") = _allocations
    dict("auditno") = _auditno
    dict("bdreftype") = _bdreftype
    dict("branchno") = _branchno
    dict("clerkno") = _clerkno
    dict("credit") = _credit
    dict("custno") = _custno
    ' A Date? without a value boxes to Nothing, so the key exists but holds Nothing.
    dict("dbdate") = _dbdate
    dict("debit") = _debit
    dict("description") = _description
    dict("docrefno") = _docrefno
    dict("editdate") = _editdate
    dict("empno") = _empno
    ' Written under "module", the key that _FromDictionary and _Fields expect.
    dict("module") = _module_
    dict("nota") = _nota
    dict("orderno") = _orderno
    dict("reference") = _reference
    dict("serverno") = _serverno
    dict("useredit") = _useredit
    dict("vatno") = _vatno
    dict("projectno") = _projectno
    dict("c_modified") = _c_modified
    Return dict
  End Function

  Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

    ' colidx maps each column name to its ordinal in the reader. A column missing from colidx is
    ' skipped and its field keeps its current value, so a query that selects only some columns
    ' loads only those.
    Dim idx As Integer = 0
    If colidx.TryGetValue("dbdetailno", idx) Then
      ' IsDBNull is checked before the typed getter, and NULL becomes 0 or Nothing, as in
      ' _FromDictionary.
      If reader.IsDBNull(idx) Then
        _dbdetailno = 0
      Else
        ' GetInt32 reads the column as a 32-bit integer, matching the Integer type that _Fields
        ' records for it.
        _dbdetailno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("allocated", idx) Then
      If reader.IsDBNull(idx) Then
        _allocated = Nothing
      Else
        _allocated = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("allocationnote", idx) Then
      If reader.IsDBNull(idx) Then
        _allocationnote = Nothing
      Else
        _allocationnote = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("allocations", idx) Then
      If reader.IsDBNull(idx) Then
        _allocations = 0
      Else
        ' The value read is capped at the setters' upper limit with Math.Min, so a value above the
        ' limit is stored as the limit itself. The field is still written directly, so this raises
        ' no PropertyHasChanged.
        _allocations = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("auditno", idx) Then
      If reader.IsDBNull(idx) Then
        _auditno = 0
      Else
        _auditno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("bdreftype", idx) Then
      If reader.IsDBNull(idx) Then
        _bdreftype = Nothing
      Else
        _bdreftype = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("branchno", idx) Then
      If reader.IsDBNull(idx) Then
        _branchno = 0
      Else
        _branchno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("clerkno", idx) Then
      If reader.IsDBNull(idx) Then
        _clerkno = 0
      Else
        _clerkno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("credit", idx) Then
      If reader.IsDBNull(idx) Then
        _credit = 0
      Else
        ' Capped with Math.Min in the same way as allocations.
        _credit = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("custno", idx) Then
      If reader.IsDBNull(idx) Then
        _custno = 0
      Else
        _custno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("dbdate", idx) Then
      If reader.IsDBNull(idx) Then
        _dbdate = Nothing
      Else
        ' A non-NULL date is stored with a value; only NULL leaves the Date? empty.
        _dbdate = reader.GetDateTime(idx)
      End If
    End If
    If colidx.TryGetValue("debit", idx) Then
      If reader.IsDBNull(idx) Then
        _debit = 0
      Else
        ' Capped with Math.Min like credit and allocations.
        _debit = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("description", idx) Then
      If reader.IsDBNull(idx) Then
        _description = Nothing
      Else
        _description = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("docrefno", idx) Then
      If reader.IsDBNull(idx) Then
        _docrefno = 0
      Else
        _docrefno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("editdate", idx) Then
      If reader.IsDBNull(idx) Then
        _editdate = Nothing
      Else
        _editdate = reader.GetDateTime(idx)
      End If
    End If
    If colidx.TryGetValue("empno", idx) Then
      If reader.IsDBNull(idx) Then
        _empno = 0
      Else
        _empno = reader.GetInt32(idx)
      End If
    End If
    ' The reader column is looked up as "module", although the field is _module_.
    If colidx.TryGetValue("module", idx) Then
      If reader.IsDBNull(idx) Then
        _module_ = Nothing
      Else
        _module_ = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("nota", idx) Then
      If reader.IsDBNull(idx) Then
        _nota = Nothing
      Else
        _nota = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("orderno", idx) Then
      If reader.IsDBNull(idx) Then
        _orderno = Nothing
      Else
        _orderno = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("reference", idx) Then
      If reader.IsDBNull(idx) Then
        _reference = Nothing
      Else
        _reference = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("serverno", idx) Then
      If reader.IsDBNull(idx) Then
        _serverno = 0
      Else
        _serverno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("useredit", idx) Then
      If reader.IsDBNull(idx) Then
        _useredit = 0
      Else
        _useredit = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("vatno", idx) Then
      If reader.IsDBNull(idx) Then
        _vatno = 0
      Else
        _vatno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("projectno", idx) Then
      If reader.IsDBNull(idx) Then
        _projectno = 0
      Else
        _projectno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("c_modified", idx) Then
      If reader.IsDBNull(idx) Then
        _c_modified = Nothing
      Else
        ' As with every column in this method, the date is written straight to the field, so
        ' loading a row raises no PropertyHasChanged.
        _c_modified = reader.GetDateTime(idx)
      End If
    End If
  End Sub

End Class
End Namespace
