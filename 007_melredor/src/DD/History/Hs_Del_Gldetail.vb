' Maps one row of the HS_DEL_GLDETAIL table onto a serializable object built on DDbase, with
' detailno as its primary key. Each column has a private backing field and an overridable
' property. The property's setter passes the value through PropertyModify, applies a length or
' range limit where one exists, and calls PropertyHasChanged only when the stored value really
' changes. Loading goes the other way: _FromDictionary and _FromSQLReader write the backing fields
' directly, and _ToDictionary reads them out. All three use the same 27 column names that _Fields
' lists with their types, so adding or renaming a column means editing the property and all four
' methods together.
Imports System.Runtime.Serialization

Namespace DD.History
''' <summary>
''' With DataContract on the class, DataContractSerializer writes only the members marked
''' DataMember, so the table metadata properties and detailno_NiceID are left out of the serialized
''' form.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Hs_Del_Gldetail
  Inherits DDbase
  #Region " TableDefinitions "
  ''' <summary>
  ''' Returns the fixed table name for this entity; IgnoreDataMember keeps it out of the data
  ''' contract.
  ''' </summary>
  <IgnoreDataMember()> _
  Public Overrides ReadOnly Property __table As String
    Get
      Return "HS_DEL_GLDETAIL"
    End Get
  End Property
  <IgnoreDataMember()> _
  Public Overrides Property __primarykey As Object
    Get
      ' Generic key access for DDbase goes through the detailno property, so a read returns the
      ' Integer key boxed as Object.
      Return Me.detailno
    End Get
    Set(ByVal value As Object)
      ' Assigning an Object to the Integer property relies on late-bound implicit conversion, so a
      ' value that cannot be converted throws InvalidCastException; because it goes through the
      ' detailno setter, PropertyModify and change notification still run.
      Me.detailno = value
    End Set
  End Property
  <IgnoreDataMember()> _
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      ' Key column name in the same lowercase form used as a dictionary key in _Fields,
      ' _FromDictionary, _ToDictionary and _FromSQLReader.
      Return "detailno"
    End Get
  End Property
  '* ExtraCaptions
  Public ReadOnly Property detailno_NiceID As String
    Get
      ' Text form of the key, for example detailno 42 gives "42"; without DataMember it is not
      ' serialized.
      Return Me.detailno.ToString()
    End Get
  End Property
  #End Region
  #Region " Properties "
    
  ''' <summary>
  ''' Integer fields start at 0, and the bulk loaders also store 0 for a database NULL, so 0 cannot
  ''' tell an unset key from a NULL one.
  ''' </summary>
  Dim _detailno As Integer
  <DataMember()> _
  Public Overridable Property detailno As Integer
    Get
      Return _detailno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      ' PropertyModify may return a different value, and the comparison below uses that result; if
      ' it maps the input back to the current value, no change is raised.
      Value = PropertyModify("detailno", Value)
      ' Notification fires only on a real difference, so setting detailno to 5 twice in a row
      ' calls PropertyHasChanged once.
      If _detailno <> Value Then doChange = True
      If doChange Then
        _detailno = Value
        PropertyHasChanged("detailno")
      End If
    End Set
  End Property

  Dim _accountno As Integer
  <DataMember()> _
  Public Overridable Property accountno As Integer
    Get
      Return _accountno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("accountno", Value)
      If _accountno <> Value Then doChange = True
      If doChange Then
        _accountno = Value
        PropertyHasChanged("accountno")
      End If
    End Set
  End Property

  Dim _auditno As Integer
  <DataMember()> _
  Public Overridable Property auditno As Integer
    Get
      Return _auditno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("auditno", Value)
      If _auditno <> Value Then doChange = True
      If doChange Then
        _auditno = Value
        PropertyHasChanged("auditno")
      End If
    End Set
  End Property

  Dim _branchno As Integer
  <DataMember()> _
  Public Overridable Property branchno As Integer
    Get
      Return _branchno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("branchno", Value)
      If _branchno <> Value Then doChange = True
      If doChange Then
        _branchno = Value
        PropertyHasChanged("branchno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Nullable so that a NULL date column can be held as an empty value rather than a default date.
  ''' </summary>
  Dim _createdate As DateTime?
  <DataMember()> _
  Public Overridable Property createdate As DateTime?
    Get
      Return _createdate
    End Get
    Set(ByVal Value As DateTime?)
      Dim doChange As Boolean = False
      Value = PropertyModify("createdate", Value)
      ' Clearing a date that was set counts as a change, and so does setting one that was empty,
      ' because Equals on a Nullable with a value returns False against an empty Nullable.
      If Not Value.HasValue Then
        If _createdate.HasValue Then doChange = True
      Else
        If Not Value.Equals(_createdate) Then doChange = True
      End If
      If doChange Then
        _createdate = Value
        PropertyHasChanged("createdate")
      End If
    End Set
  End Property

  Dim _credit As Decimal
  <DataMember()> _
  Public Overridable Property credit As Decimal
    Get
      Return _credit
    End Get
    Set(ByVal Value As Decimal)
      Dim doChange As Boolean = False
      ' The nested single-line If replaces an out-of-range value with the bound only when there is
      ' no _ddx or _ddx._loading is False; while loading, the raw value goes on unchanged. The
      ' limit is applied before PropertyModify, so PropertyModify sees the bounded value.
      If Value > MaxValuePrecisionScale(12, 2) Then If IsNothing(_ddx) OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(12, 2)
      ' Same rule for the lower bound, computed from the same arguments 12 and 2.
      If Value < MinValuePrecisionScale(12, 2) Then If IsNothing(_ddx) OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(12, 2)
      Value = PropertyModify("credit", Value)
      If _credit <> Value Then doChange = True
      If doChange Then
        _credit = Value
        PropertyHasChanged("credit")
      End If
    End Set
  End Property

  Dim _dbcrno As Integer
  <DataMember()> _
  Public Overridable Property dbcrno As Integer
    Get
      Return _dbcrno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("dbcrno", Value)
      If _dbcrno <> Value Then doChange = True
      If doChange Then
        _dbcrno = Value
        PropertyHasChanged("dbcrno")
      End If
    End Set
  End Property

  Dim _debit As Decimal
  <DataMember()> _
  Public Overridable Property debit As Decimal
    Get
      Return _debit
    End Get
    Set(ByVal Value As Decimal)
      Dim doChange As Boolean = False
      If Value > MaxValuePrecisionScale(12, 2) Then If IsNothing(_ddx) OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(12, 2)
      If Value < MinValuePrecisionScale(12, 2) Then If IsNothing(_ddx) OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(12, 2)
      Value = PropertyModify("debit", Value)
      If _debit <> Value Then doChange = True
      If doChange Then
        _debit = Value
        PropertyHasChanged("debit")
      End If
    End Set
  End Property

  Dim _description As String
  <DataMember()> _
  Public Overridable Property description As String
    Get
      Return _description
    End Get
    Set(ByVal Value As String)
      Dim doChange As Boolean = False
      ' A 300-character string keeps its first 255 characters. doChange is set here, so a
      ' truncated assignment always notifies, even if the cut text equals what is stored. Nothing
      ' passes through without truncation.
      If Not Value Is Nothing AndAlso Value.Length > 255 Then
        Value = Value.Substring(0, 255)
        doChange = True
      End If
      ' PropertyModify runs after truncation, and its result is stored without being cut again.
      Value = PropertyModify("description", Value)
      If Value Is Nothing Then
        If Not _description Is Nothing Then doChange = True
      Else
        ' String.Equals compares ordinally and case-sensitively, so changing "abc" to "ABC" counts
        ' as a change.
        If Not Value.Equals(_description) Then doChange = True
      End If
      If doChange Then
        _description = Value
        PropertyHasChanged("description")
      End If
    End Set
  End Property

  Dim _docrefno As Integer
  <DataMember()> _
  Public Overridable Property docrefno As Integer
    Get
      Return _docrefno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("docrefno", Value)
      If _docrefno <> Value Then doChange = True
      If doChange Then
        _docrefno = Value
        PropertyHasChanged("docrefno")
      End If
    End Set
  End Property

  Dim _seqno As Integer
  <DataMember()> _
  Public Overridable Property seqno As Integer
    Get
      Return _seqno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("seqno", Value)
      If _seqno <> Value Then doChange = True
      If doChange Then
        _seqno = Value
        PropertyHasChanged("seqno")
      End If
    End Set
  End Property

  Dim _editdate As DateTime?
  <DataMember()> _
  Public Overridable Property editdate As DateTime?
    Get
      Return _editdate
    End Get
    Set(ByVal Value As DateTime?)
      Dim doChange As Boolean = False
      Value = PropertyModify("editdate", Value)
      If Not Value.HasValue Then
        If _editdate.HasValue Then doChange = True
      Else
        If Not Value.Equals(_editdate) Then doChange = True
      End If
      If doChange Then
        _editdate = Value
        PropertyHasChanged("editdate")
      End If
    End Set
  End Property

  Dim _exported As Integer
  <DataMember()> _
  Public Overridable Property exported As Integer
    Get
      Return _exported
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("exported", Value)
      If _exported <> Value Then doChange = True
      If doChange Then
        _exported = Value
        PropertyHasChanged("exported")
      End If
    End Set
  End Property

  Dim _gldate As DateTime?
  <DataMember()> _
  Public Overridable Property gldate As DateTime?
    Get
      Return _gldate
    End Get
    Set(ByVal Value As DateTime?)
      Dim doChange As Boolean = False
      Value = PropertyModify("gldate", Value)
      If Not Value.HasValue Then
        If _gldate.HasValue Then doChange = True
      Else
        If Not Value.Equals(_gldate) Then doChange = True
      End If
      If doChange Then
        _gldate = Value
        PropertyHasChanged("gldate")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The property is named module_, and that name is what PropertyModify and PropertyHasChanged
  ''' receive, but _Fields, both dictionary methods and the reader use the column key "module"; keep
  ''' both spellings in step when renaming.
  ''' </summary>
  Dim _module_ As String
  <DataMember()> _
  Public Overridable Property module_ As String
    Get
      Return _module_
    End Get
    Set(ByVal Value As String)
      Dim doChange As Boolean = False
      If Not Value Is Nothing AndAlso Value.Length > 255 Then
        Value = Value.Substring(0, 255)
        doChange = True
      End If
      Value = PropertyModify("module_", Value)
      If Value Is Nothing Then
        If Not _module_ Is Nothing Then doChange = True
      Else
        If Not Value.Equals(_module_) Then doChange = True
      End If
      If doChange Then
        _module_ = Value
        PropertyHasChanged("module_")
      End If
    End Set
  End Property

  Dim _nota As String
  <DataMember()> _
  Public Overridable Property nota As String
    Get
      Return _nota
    End Get
    Set(ByVal Value As String)
      Dim doChange As Boolean = False
      If Not Value Is Nothing AndAlso Value.Length > 255 Then
        Value = Value.Substring(0, 255)
        doChange = True
      End If
      Value = PropertyModify("nota", Value)
      If Value Is Nothing Then
        If Not _nota Is Nothing Then doChange = True
      Else
        If Not Value.Equals(_nota) Then doChange = True
      End If
      If doChange Then
        _nota = Value
        PropertyHasChanged("nota")
      End If
    End Set
  End Property

  ''' <summary>
  ''' A database NULL loaded by the bulk readers becomes False here, the same as a stored False.
  ''' </summary>
  Dim _reconciled As Boolean
  <DataMember()> _
  Public Overridable Property reconciled As Boolean
    Get
      Return _reconciled
    End Get
    Set(ByVal Value As Boolean)
      Dim doChange As Boolean = False
      Value = PropertyModify("reconciled", Value)
      If _reconciled <> Value Then doChange = True
      If doChange Then
        _reconciled = Value
        PropertyHasChanged("reconciled")
      End If
    End Set
  End Property

  Dim _reference As String
  <DataMember()> _
  Public Overridable Property reference As String
    Get
      Return _reference
    End Get
    Set(ByVal Value As String)
      Dim doChange As Boolean = False
      If Not Value Is Nothing AndAlso Value.Length > 255 Then
        Value = Value.Substring(0, 255)
        doChange = True
      End If
      Value = PropertyModify("reference", Value)
      If Value Is Nothing Then
        If Not _reference Is Nothing Then doChange = True
      Else
        If Not Value.Equals(_reference) Then doChange = True
      End If
      If doChange Then
        _reference = Value
        PropertyHasChanged("reference")
      End If
    End Set
  End Property

  Dim _reversal_for_auditno As Integer
  <DataMember()> _
  Public Overridable Property reversal_for_auditno As Integer
    Get
      Return _reversal_for_auditno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("reversal_for_auditno", Value)
      If _reversal_for_auditno <> Value Then doChange = True
      If doChange Then
        _reversal_for_auditno = Value
        PropertyHasChanged("reversal_for_auditno")
      End If
    End Set
  End Property

  Dim _reversed_by_auditno As Integer
  <DataMember()> _
  Public Overridable Property reversed_by_auditno As Integer
    Get
      Return _reversed_by_auditno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("reversed_by_auditno", Value)
      If _reversed_by_auditno <> Value Then doChange = True
      If doChange Then
        _reversed_by_auditno = Value
        PropertyHasChanged("reversed_by_auditno")
      End If
    End Set
  End Property

  Dim _serverno As Integer
  <DataMember()> _
  Public Overridable Property serverno As Integer
    Get
      Return _serverno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("serverno", Value)
      If _serverno <> Value Then doChange = True
      If doChange Then
        _serverno = Value
        PropertyHasChanged("serverno")
      End If
    End Set
  End Property

  Dim _useredit As Integer
  <DataMember()> _
  Public Overridable Property useredit As Integer
    Get
      Return _useredit
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("useredit", Value)
      If _useredit <> Value Then doChange = True
      If doChange Then
        _useredit = Value
        PropertyHasChanged("useredit")
      End If
    End Set
  End Property

  Dim _vatamount As Decimal
  <DataMember()> _
  Public Overridable Property vatamount As Decimal
    Get
      Return _vatamount
    End Get
    Set(ByVal Value As Decimal)
      Dim doChange As Boolean = False
      ' Same clamping rule as credit and debit, including the exemption while _ddx is loading.
      If Value > MaxValuePrecisionScale(12, 2) Then If IsNothing(_ddx) OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(12, 2)
      If Value < MinValuePrecisionScale(12, 2) Then If IsNothing(_ddx) OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(12, 2)
      Value = PropertyModify("vatamount", Value)
      If _vatamount <> Value Then doChange = True
      If doChange Then
        _vatamount = Value
        PropertyHasChanged("vatamount")
      End If
    End Set
  End Property

  Dim _vatno As Integer
  <DataMember()> _
  Public Overridable Property vatno As Integer
    Get
      Return _vatno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("vatno", Value)
      If _vatno <> Value Then doChange = True
      If doChange Then
        _vatno = Value
        PropertyHasChanged("vatno")
      End If
    End Set
  End Property

  Dim _vatrekonno As Integer
  <DataMember()> _
  Public Overridable Property vatrekonno As Integer
    Get
      Return _vatrekonno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("vatrekonno", Value)
      If _vatrekonno <> Value Then doChange = True
      If doChange Then
        _vatrekonno = Value
        PropertyHasChanged("vatrekonno")
      End If
    End Set
  End Property

  Dim _projectno As Integer
  <DataMember()> _
  Public Overridable Property projectno As Integer
    Get
      Return _projectno
    End Get
    Set(ByVal Value As Integer)
      Dim doChange As Boolean = False
      Value = PropertyModify("projectno", Value)
      If _projectno <> Value Then doChange = True
      If doChange Then
        _projectno = Value
        PropertyHasChanged("projectno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Compared and notified like the other nullable dates; the bulk loaders write it directly
  ''' without notification.
  ''' </summary>
  Dim _c_modified As DateTime?
  <DataMember()> _
  Public Overridable Property c_modified As DateTime?
    Get
      Return _c_modified
    End Get
    Set(ByVal Value As DateTime?)
      Dim doChange As Boolean = False
      Value = PropertyModify("c_modified", Value)
      If Not Value.HasValue Then
        If _c_modified.HasValue Then doChange = True
      Else
        If Not Value.Equals(_c_modified) Then doChange = True
      End If
      If doChange Then
        _c_modified = Value
        PropertyHasChanged("c_modified")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Builds a new map from column name to CLR type on every call, pre-sized to its 27 entries; the
  ''' keys must match those used by the load and export methods.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    Dim ht As New Dictionary(Of String, Type)(27)
    ht("detailno") = GetType(Integer)
    ht("accountno") = GetType(Integer)
    ht("auditno") = GetType(Integer)
    ht("branchno") = GetType(Integer)
    ht("createdate") = GetType(DateTime?)
    ht("credit") = GetType(Decimal)
    ht("dbcrno") = GetType(Integer)
    ht("debit") = GetType(Decimal)
    ht("description") = GetType(String)
    ht("docrefno") = GetType(Integer)
    ht("seqno") = GetType(Integer)
    ht("editdate") = GetType(DateTime?)
    ht("exported") = GetType(Integer)
    ht("gldate") = GetType(DateTime?)
    ht("module") = GetType(String)
    ht("nota") = GetType(String)
    ht("reconciled") = GetType(Boolean)
    ht("reference") = GetType(String)
    ht("reversal_for_auditno") = GetType(Integer)
    ht("reversed_by_auditno") = GetType(Integer)
    ht("serverno") = GetType(Integer)
    ht("useredit") = GetType(Integer)
    ht("vatamount") = GetType(Decimal)
    ht("vatno") = GetType(Integer)
    ht("vatrekonno") = GetType(Integer)
    ht("projectno") = GetType(Integer)
    ht("c_modified") = GetType(DateTime?)
    Return ht
  End Function
  Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    ' Shared, so a dictionary can be sanitized against this class's column types without an
    ' instance; the work is done by the inherited SanitizeDictionary.
    Return SanitizeDictionary(_Fields, dict)
  End Function
  ''' <summary>
  ''' Loads backing fields directly, which skips PropertyModify, clamping, truncation and
  ''' PropertyHasChanged; a decimal or string that is out of range is therefore stored as given.
  ''' </summary>
  Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
    If sanitize Then
      ' Sanitizing happens before any lookup, so every read below sees the cleaned dictionary;
      ' dict is ByVal, so the caller's reference is not replaced.
      dict = _SanitizeDictionary(dict)
    End If
    ' One holder is reused by every TryGetValue below.
    Dim _o As Object = Nothing
    ' A missing key leaves the field as it was, so a partial dictionary updates only the columns
    ' it names.
    If dict.TryGetValue("detailno", _o) Then
      If _o Is DBNull.Value Then
        ' Nothing for an Integer gives 0.
        _detailno = Nothing
      Else
        ' CInt accepts any convertible value: a Long 7 or the string "7" gives 7, a Double 2.5
        ' gives 2 by round-half-to-even, and non-numeric text throws InvalidCastException.
        _detailno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("accountno", _o) Then
      If _o Is DBNull.Value Then
        _accountno = Nothing
      Else
        _accountno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("auditno", _o) Then
      If _o Is DBNull.Value Then
        _auditno = Nothing
      Else
        _auditno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("branchno", _o) Then
      If _o Is DBNull.Value Then
        _branchno = Nothing
      Else
        _branchno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("createdate", _o) Then
      If _o Is DBNull.Value Then
        _createdate = Nothing
      Else
        ' A boxed DateTime converts to a filled Nullable, and Nothing, which _ToDictionary
        ' produces for an empty date, converts to an empty one.
        _createdate = CType(_o, DateTime?)
      End If
    End If
    If dict.TryGetValue("credit", _o) Then
      If _o Is DBNull.Value Then
        _credit = Nothing
      Else
        ' CDec converts the value with no range check, unlike the credit setter.
        _credit = CDec(_o)
      End If
    End If
    If dict.TryGetValue("dbcrno", _o) Then
      If _o Is DBNull.Value Then
        _dbcrno = Nothing
      Else
        _dbcrno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("debit", _o) Then
      If _o Is DBNull.Value Then
        _debit = Nothing
      Else
        _debit = CDec(_o)
      End If
    End If
    If dict.TryGetValue("description", _o) Then
      If _o Is DBNull.Value Then
        _description = Nothing
      Else
        _description = CStr(_o)
      End If
    End If
    If dict.TryGetValue("docrefno", _o) Then
      If _o Is DBNull.Value Then
        _docrefno = Nothing
      Else
        _docrefno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("seqno", _o) Then
      If _o Is DBNull.Value Then
        _seqno = Nothing
      Else
        _seqno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("editdate", _o) Then
      If _o Is DBNull.Value Then
        _editdate = Nothing
      Else
        _editdate = CType(_o, DateTime?)
      End If
    End If
    If dict.TryGetValue("exported", _o) Then
      If _o Is DBNull.Value Then
        _exported = Nothing
      Else
        _exported = CInt(_o)
      End If
    End If
    If dict.TryGetValue("gldate", _o) Then
      If _o Is DBNull.Value Then
        _gldate = Nothing
      Else
        _gldate = CType(_o, DateTime?)
      End If
    End If
    ' The column key is "module", which fills the _module_ field.
    If dict.TryGetValue("module", _o) Then
      If _o Is DBNull.Value Then
        _module_ = Nothing
      Else
        _module_ = CStr(_o)
      End If
    End If
    If dict.TryGetValue("nota", _o) Then
      If _o Is DBNull.Value Then
        _nota = Nothing
      Else
        _nota = CStr(_o)
      End If
    End If
    If dict.TryGetValue("reconciled", _o) Then
      If _o Is DBNull.Value Then
        _reconciled = Nothing
      Else
        ' CBool turns any nonzero number into True and parses "True" or "False" text.
        _reconciled = CBool(_o)
      End If
    End If
    If dict.TryGetValue("reference", _o) Then
      If _o Is DBNull.Value Then
        _reference = Nothing
      Else
        _reference = CStr(_o)
      End If
    End If
    If dict.TryGetValue("reversal_for_auditno", _o) Then
      If _o Is DBNull.Value Then
        _reversal_for_auditno = Nothing
      Else
        _reversal_for_auditno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("reversed_by_auditno", _o) Then
      If _o Is DBNull.Value Then
        _reversed_by_auditno = Nothing
      Else
        _reversed_by_auditno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("serverno", _o) Then
      If _o Is DBNull.Value Then
        _serverno = Nothing
      Else
        _serverno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("useredit", _o) Then
      If _o Is DBNull.Value Then
        _useredit = Nothing
      Else
        _useredit = CInt(_o)
      End If
    End If
    ' Stored as converted, with no clamping against the precision limits used by the setter.
    If dict.TryGetValue("vatamount", _o) Then
      If _o Is DBNull.Value Then
        _vatamount = Nothing
      Else
        _vatamount = CDec(_o)
      End If
    End If
    If dict.TryGetValue("vatno", _o) Then
      If _o Is DBNull.Value Then
        _vatno = Nothing
      Else
        _vatno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("vatrekonno", _o) Then
      If _o Is DBNull.Value Then
        _vatrekonno = Nothing
      Else
        _vatrekonno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("projectno", _o) Then
      If _o Is DBNull.Value Then
        _projectno = Nothing
      Else
        _projectno = CInt(_o)
      End If
    End If
    If dict.TryGetValue("c_modified", _o) Then
      If _o Is DBNull.Value Then
        _c_modified = Nothing
      Else
        _c_modified = CType(_o, DateTime?)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Exports the current backing fields as boxed values keyed by column name. Empty dates and
  ''' Nothing strings come out as Nothing, not DBNull, and _FromDictionary reads them back
  ''' unchanged, so a round trip gives back the same values.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As New Dictionary(Of String, Object)(27)
    dict("detailno") = _detailno
    dict("accountno") = _accountno
    dict("auditno") = _auditno
    dict("branchno") = _branchno
    dict("createdate") = _createdate
    dict("credit") = _credit
    dict("dbcrno") = _dbcrno
    dict("debit") = _debit
    dict("description") = _description
    dict("docrefno") = _docrefno
    dict("seqno") = _seqno
    dict("editdate") = _editdate
    dict("exported") = _exported
    dict("gldate") = _gldate
    ' Key "module" is read from the _module_ field, matching _FromDictionary and _Fields.
    dict("module") = _module_
    dict("nota") = _nota
    dict("reconciled") = _reconciled
    dict("reference") = _reference
    dict("reversal_for_auditno") = _reversal_for_auditno
    dict("reversed_by_auditno") = _reversed_by_auditno
    dict("serverno") = _serverno
    dict("useredit") = _useredit
    dict("vatamount") = _vatamount
    dict("vatno") = _vatno
    dict("vatrekonno") = _vatrekonno
    dict("projectno") = _projectno
    dict("c_modified") = _c_modified
    Return dict
  End Function

  ''' <summary>
  ''' colidx maps column names to reader ordinals, so the caller can resolve them once per result
  ''' set and reuse the map for every row; a column not in the map leaves its field untouched.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
    ' One ordinal holder is reused by every lookup below.
    Dim i As Integer = 0
    If colidx.TryGetValue("detailno", i) Then
      If reader.IsDBNull(i) Then
        _detailno = Nothing
      Else
        ' The typed getter needs the provider to supply this column as a 32-bit integer; NULL is
        ' checked first because GetInt32 cannot read it.
        _detailno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("accountno", i) Then
      If reader.IsDBNull(i) Then
        _accountno = Nothing
      Else
        _accountno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("auditno", i) Then
      If reader.IsDBNull(i) Then
        _auditno = Nothing
      Else
        _auditno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("branchno", i) Then
      If reader.IsDBNull(i) Then
        _branchno = Nothing
      Else
        _branchno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("createdate", i) Then
      If reader.IsDBNull(i) Then
        _createdate = Nothing
      Else
        ' GetDateTime returns a plain DateTime, which is widened into the Nullable field.
        _createdate = reader.GetDateTime(i)
      End If
    End If
    If colidx.TryGetValue("credit", i) Then
      If reader.IsDBNull(i) Then
        _credit = Nothing
      Else
        ' Only the upper limit applies here: a value above it is cut to the maximum, a value below
        ' the lower limit is kept, and _ddx._loading is not checked.
        _credit = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("dbcrno", i) Then
      If reader.IsDBNull(i) Then
        _dbcrno = Nothing
      Else
        _dbcrno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("debit", i) Then
      If reader.IsDBNull(i) Then
        _debit = Nothing
      Else
        _debit = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("description", i) Then
      If reader.IsDBNull(i) Then
        _description = Nothing
      Else
        ' No 255-character cut is applied when reading, so longer database text is stored whole.
        _description = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("docrefno", i) Then
      If reader.IsDBNull(i) Then
        _docrefno = Nothing
      Else
        _docrefno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("seqno", i) Then
      If reader.IsDBNull(i) Then
        _seqno = Nothing
      Else
        _seqno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("editdate", i) Then
      If reader.IsDBNull(i) Then
        _editdate = Nothing
      Else
        _editdate = reader.GetDateTime(i)
      End If
    End If
    If colidx.TryGetValue("exported", i) Then
      If reader.IsDBNull(i) Then
        _exported = Nothing
      Else
        _exported = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("gldate", i) Then
      If reader.IsDBNull(i) Then
        _gldate = Nothing
      Else
        _gldate = reader.GetDateTime(i)
      End If
    End If
    If colidx.TryGetValue("module", i) Then
      If reader.IsDBNull(i) Then
        _module_ = Nothing
      Else
        _module_ = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("nota", i) Then
      If reader.IsDBNull(i) Then
        _nota = Nothing
      Else
        _nota = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("reconciled", i) Then
      If reader.IsDBNull(i) Then
        _reconciled = Nothing
      Else
        ' A NULL reconciled column loads as False.
        _reconciled = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("reference", i) Then
      If reader.IsDBNull(i) Then
        _reference = Nothing
      Else
        _reference = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("reversal_for_auditno", i) Then
      If reader.IsDBNull(i) Then
        _reversal_for_auditno = Nothing
      Else
        _reversal_for_auditno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("reversed_by_auditno", i) Then
      If reader.IsDBNull(i) Then
        _reversed_by_auditno = Nothing
      Else
        _reversed_by_auditno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("serverno", i) Then
      If reader.IsDBNull(i) Then
        _serverno = Nothing
      Else
        _serverno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("useredit", i) Then
      If reader.IsDBNull(i) Then
        _useredit = Nothing
      Else
        _useredit = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("vatamount", i) Then
      If reader.IsDBNull(i) Then
        _vatamount = Nothing
      Else
        ' Same upper-only cap as credit and debit.
        _vatamount = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("vatno", i) Then
      If reader.IsDBNull(i) Then
        _vatno = Nothing
      Else
        _vatno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("vatrekonno", i) Then
      If reader.IsDBNull(i) Then
        _vatrekonno = Nothing
      Else
        _vatrekonno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("projectno", i) Then
      If reader.IsDBNull(i) Then
        _projectno = Nothing
      Else
        _projectno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("c_modified", i) Then
      If reader.IsDBNull(i) Then
        _c_modified = Nothing
      Else
        ' Last of the 27 columns; keep this list in the same key set as _Fields when adding
        ' fields.
        _c_modified = reader.GetDateTime(i)
      End If
    End If
  End Sub
  #End Region
End Class
End Namespace
