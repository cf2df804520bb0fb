' Maps rows of the C_BANKBRANCHES and C_BANKS tables onto DDbase records whose properties are
' backed by private fields. Property setters pass values through PropertyModify, cut strings to
' fixed lengths, and call PropertyHasChanged only when the stored value actually changes. A branch
' keeps a nullable bankno link and a separately cached C_Banks object; the bankno setter, setBank
' and loadBank keep the two in step. _FromDictionary and _FromSQLReader write the backing fields
' directly, so loading skips truncation, PropertyModify, foreign-key checks and change
' notification, while _ToDictionary returns the stored fields.
Option Explicit On

Imports melredor.directcode
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Common
  ''' <summary>
  ''' Branch record keyed by an integer bankbranchno, with an optional bankno pointing at a C_Banks
  ''' row.
  ''' </summary>
  <System.Serializable(), DataContract()> _
  Public Class C_Bankbranches
    Inherits DDbase
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
      Get
        Return "C_BANKBRANCHES"
      End Get
    End Property

    ''' <summary>
    ''' Routes through the bankbranchno setter, so PropertyModify and change notification apply;
    ''' CType turns a Nothing value into 0.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
      Get
        Return Me.bankbranchno
      End Get
      Set(value As Object)
        Me.bankbranchno = CType(value, Integer)
      End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
      Get
        Return "bankbranchno"
      End Get
    End Property


    Public ReadOnly Property bankbranchno_NiceID As String
      Get
        Return bankbranchno.ToString
      End Get
    End Property


    Private _bankbranchno As Integer
    <DataMember()> _
    Public Overridable Property bankbranchno() As Integer
      Get
        Return _bankbranchno
      End Get
      Set(value As Integer)
        Dim haschanged As Boolean = False
        ' The value returned by PropertyModify replaces the incoming value before the comparison,
        ' so a change is judged on the modified value.
        value = CType(PropertyModify("bankbranchno", value), Integer)
        If _bankbranchno <> value Then
          haschanged = True
        End If

        ' Notification fires only on a real change, so assigning the same number twice raises it
        ' once.
        If haschanged Then
          _bankbranchno = value
          Me.PropertyHasChanged("bankbranchno")
        End If
      End Set
    End Property


    Private _bankno As Integer?
    <DataMember()> _
    Public Overridable Property bankno() As Integer?
      Get
        Return _bankno
      End Get
      Set(value As Integer?)
        ' Zero counts as "no bank": setting 0 stores Nothing. A Nothing input makes the comparison
        ' Nothing, which If treats as False, so it stays Nothing.
        If value = 0 Then value = Nothing

        Dim haschanged As Boolean = False
        value = CType(PropertyModify("bankno", value), Integer?)
        If value Is Nothing Then
          If Not _bankno Is Nothing Then
            haschanged = True
          End If
        Else
          ' Nullable Equals compares values, so 5 against a stored 5 is no change, while 5 against
          ' a stored Nothing is a change.
          If Not value.Equals(_bankno) Then
            haschanged = True
          End If
        End If

        If haschanged Then
          ' The existence check runs only with a context, a non-null key, not during context
          ' loading, and with __checkForeignExists on. On failure it throws before any field is
          ' touched, so the old bankno and cached Bank remain.
          If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
            If Not _ddx.Exists(Of melredor.Common.C_Banks)(value) Then
              Throw New DatabaseNotFoundException(String.Format("C_BANKS #{0} Does Not Exist In Database [C_Bankbranches]", value))
            End If
          End If
          ' Drops the cached bank so the next Bank access loads the row that matches the new key.
          _Bank = Nothing
          _bankno = value
          Me.PropertyHasChanged("bankno")
        End If
      End Set
    End Property
    Private _Bank As melredor.Common.C_Banks = Nothing
    <Browsable(True), JsonIgnore, IgnoreDataMember()> _
    Public Overridable ReadOnly Property Bank() As melredor.Common.C_Banks
      Get
        ' Without a key this returns Nothing. With a key but no cached object, it loads only when
        ' __AutoLoad is on and throws otherwise. If auto-loading is on but no context is set,
        ' loadBank exits silently and Nothing is returned although bankno is set.
        If Not _bankno Is Nothing Then
          If _Bank Is Nothing Then
            If __AutoLoad Then
              loadBank()
            Else
              Throw New Exception("Attempted to access Bank before calling loadBank [C_BANKS]")
            End If
          End If
          Return _Bank
        Else
          Return Nothing
        End If
      End Get
    End Property
    ''' <summary>
    ''' Gives Nothing when there is no bank, otherwise the key as text.
    ''' </summary>
    Public ReadOnly Property bankno_NiceID As String
      Get
        If bankno Is Nothing Then Return Nothing
        Return bankno.ToString
      End Get
    End Property
    ''' <summary>
    ''' Checks only that an object is cached, not that its key still equals bankno.
    ''' </summary>
    Public Function isloadedBank() As Boolean
      If _Bank Is Nothing Then Return False
      Return True
    End Function
    Public Sub unloadBank()
      _Bank = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when the cached bank already has the current key; cached
    ''' selects LoadCached instead of Load on the context.
    ''' </summary>
    Overloads Sub loadBank(Optional reload As Boolean = False, Optional cached As Boolean = False)

      Dim ddx As MelreDorContext = _ddx
      ' A missing context is tolerated only under auto-load, where the caller simply gets no bank.
      If ddx Is Nothing Then
        If __AutoLoad Then
          Exit Sub
        Else
          Throw New Exception("_ddx DataContext not set - loadBank")
        End If
      End If

      ' With no key, any stale cached bank is cleared rather than left behind.
      If _bankno Is Nothing Then
        _Bank = Nothing
        Exit Sub
      End If

      If Not _Bank Is Nothing Then
        If Not reload Then
          ' The cached object is reused only if its primary key still matches bankno; otherwise it
          ' is fetched again.
          If Not _Bank Is Nothing AndAlso _Bank.__primarykey = _bankno Then
            Exit Sub
          End If
        End If
      End If

      If cached Then
        _Bank = ddx.LoadCached(Of melredor.Common.C_Banks)(_bankno)

      Else
        _Bank = ddx.Load(Of melredor.Common.C_Banks)(_bankno)
      End If

    End Sub
    ''' <summary>
    ''' Sets the object and the key together without PropertyModify or the foreign-key check. The
    ''' "bankno" notification depends on the key, not the object. With stored key 5, an object whose
    ''' key is 5 raises nothing even if it is a different instance, while an object with key 7
    ''' stores 7 and raises it.
    ''' </summary>
    Public Sub setBank(ob As melredor.Common.C_Banks)
      Dim haschanged As Boolean
      If isloadedBank() Then
        If Not Me.Bank Is ob Then
          haschanged = True
        Else
          haschanged = False
        End If
      Else
        haschanged = True
      End If
      _Bank = ob
      ' Passing Nothing clears the key; notification then depends only on the comparison made
      ' above, since the key branch is skipped.
      If ob Is Nothing Then
        _bankno = Nothing
      Else
        If Not _bankno Is Nothing Then
          If _bankno = ob.__primarykey Then
            haschanged = False
          Else
            ' The object's key is converted to Integer, so a key that does not convert throws here
            ' after _Bank has already been replaced.
            _bankno = Convert.ToInt32(ob.__primarykey)
            haschanged = True
          End If
        Else
          _bankno = Convert.ToInt32(ob.__primarykey)
          haschanged = True
        End If
      End If
      If haschanged Then
        PropertyHasChanged("bankno")
      End If
    End Sub

    Private _branchcode As String
    <DataMember()> _
    Public Overridable Property branchcode() As String
      Get
        Return _branchcode
      End Get
      Set(value As String)
        Dim haschanged As Boolean = False
        ' Strings longer than 12 characters are cut. The cut alone marks a change, so assigning
        ' "ABCDEFGHIJKLMN" when "ABCDEFGHIJKL" is stored still raises a notification.
        ' PropertyModify runs after the cut, so its result is not re-truncated.
        If value IsNot Nothing Then
          If value.Length > 12 Then
            value = value.Substring(0, 12)
            haschanged = True
          End If
        End If
        value = CType(PropertyModify("branchcode", value), String)
        If value Is Nothing Then
          If Not _branchcode Is Nothing Then
            haschanged = True
          End If
        Else
          If Not value.Equals(_branchcode) Then
            haschanged = True
          End If
        End If

        If haschanged Then
          _branchcode = value
          Me.PropertyHasChanged("branchcode")
        End If
      End Set
    End Property


    Private _branchname As String
    <DataMember()> _
    Public Overridable Property branchname() As String
      Get
        Return _branchname
      End Get
      Set(value As String)
        Dim haschanged As Boolean = False
        ' Same cut-then-compare pattern as branchcode, with a 60-character limit.
        If value IsNot Nothing Then
          If value.Length > 60 Then
            value = value.Substring(0, 60)
            haschanged = True
          End If
        End If
        value = CType(PropertyModify("branchname", value), String)
        If value Is Nothing Then
          If Not _branchname Is Nothing Then
            haschanged = True
          End If
        Else
          If Not value.Equals(_branchname) Then
            haschanged = True
          End If
        End If

        If haschanged Then
          _branchname = value
          Me.PropertyHasChanged("branchname")
        End If
      End Set
    End Property


    Private _contacts As String
    <DataMember()> _
    Public Overridable Property contacts() As String
      Get
        Return _contacts
      End Get
      Set(value As String)
        Dim haschanged As Boolean = False
        ' Same pattern, cut at 255 characters.
        If value IsNot Nothing Then
          If value.Length > 255 Then
            value = value.Substring(0, 255)
            haschanged = True
          End If
        End If
        value = CType(PropertyModify("contacts", value), String)
        If value Is Nothing Then
          If Not _contacts Is Nothing Then
            haschanged = True
          End If
        Else
          If Not value.Equals(_contacts) Then
            haschanged = True
          End If
        End If

        If haschanged Then
          _contacts = value
          Me.PropertyHasChanged("contacts")
        End If
      End Set
    End Property


    Private _swiftcode As String
    <DataMember()> _
    Public Overridable Property swiftcode() As String
      Get
        Return _swiftcode
      End Get
      Set(value As String)
        Dim haschanged As Boolean = False
        ' Same pattern, cut at 20 characters.
        If value IsNot Nothing Then
          If value.Length > 20 Then
            value = value.Substring(0, 20)
            haschanged = True
          End If
        End If
        value = CType(PropertyModify("swiftcode", value), String)
        If value Is Nothing Then
          If Not _swiftcode Is Nothing Then
            haschanged = True
          End If
        Else
          If Not value.Equals(_swiftcode) Then
            haschanged = True
          End If
        End If

        If haschanged Then
          _swiftcode = value
          Me.PropertyHasChanged("swiftcode")
        End If
      End Set
    End Property


    Private _telnumbers As String
    <DataMember()> _
    Public Overridable Property telnumbers() As String
      Get
        Return _telnumbers
      End Get
      Set(value As String)
        Dim haschanged As Boolean = False
        ' Same pattern, cut at 255 characters.
        If value IsNot Nothing Then
          If value.Length > 255 Then
            value = value.Substring(0, 255)
            haschanged = True
          End If
        End If
        value = CType(PropertyModify("telnumbers", value), String)
        If value Is Nothing Then
          If Not _telnumbers Is Nothing Then
            haschanged = True
          End If
        Else
          If Not value.Equals(_telnumbers) Then
            haschanged = True
          End If
        End If

        If haschanged Then
          _telnumbers = value
          Me.PropertyHasChanged("telnumbers")
        End If
      End Set
    End Property

#Region " Base Code "


    ''' <summary>
    ''' Name-to-type map handed to SanitizeDictionary. It also lists Bank, typed like bankno, and
    ''' holds eight entries; the constructor argument is only an initial capacity.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim result As New Dictionary(Of String, Type)(7)
      result("bankbranchno") = GetType(Integer)
      result("bankno") = GetType(Integer?)
      result("Bank") = GetType(Integer?)
      result("branchcode") = GetType(String)
      result("branchname") = GetType(String)
      result("contacts") = GetType(String)
      result("swiftcode") = GetType(String)
      result("telnumbers") = GetType(String)

      Return result
    End Function

    ''' <summary>
    ''' Supplies this class's field map to the base SanitizeDictionary.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly, bypassing setters, so no truncation, PropertyModify,
    ''' existence check or notification happens. Keys absent from dict leave their fields untouched.
    ''' DBNull becomes 0 for the key and Nothing elsewhere. _Bank is not cleared, so a cached bank
    ''' can disagree with a newly loaded bankno.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of System.String, System.Object), Optional sanitize As Boolean = False)

      ' Sanitizing replaces the dictionary before any lookups.
      If sanitize = True Then
        dict = _SanitizeDictionary(dict)
      End If

      Dim val As Object = Nothing

      If dict.TryGetValue("bankbranchno", val) Then
        If val Is DBNull.Value Then
          _bankbranchno = 0
        Else
          _bankbranchno = CType(val, system.int32)
        End If
      End If

      If dict.TryGetValue("bankno", val) Then
        If val Is DBNull.Value Then
          _bankno = Nothing
        Else
          _bankno = CType(val, Integer?)
        End If
      End If

      If dict.TryGetValue("branchcode", val) Then
        If val Is DBNull.Value Then
          _branchcode = Nothing
        Else
          _branchcode = CType(val, system.string)
        End If
      End If

      If dict.TryGetValue("branchname", val) Then
        If val Is DBNull.Value Then
          _branchname = Nothing
        Else
          _branchname = CType(val, system.string)
        End If
      End If

      If dict.TryGetValue("contacts", val) Then
        If val Is DBNull.Value Then
          _contacts = Nothing
        Else
          _contacts = CType(val, system.string)
        End If
      End If

      If dict.TryGetValue("swiftcode", val) Then
        If val Is DBNull.Value Then
          _swiftcode = Nothing
        Else
          _swiftcode = CType(val, system.string)
        End If
      End If

      If dict.TryGetValue("telnumbers", val) Then
        If val Is DBNull.Value Then
          _telnumbers = Nothing
        Else
          _telnumbers = CType(val, system.string)
        End If
      End If

    End Sub

    ''' <summary>
    ''' Returns the stored fields under their column names, with Nothing rather than DBNull for
    ''' empty values; the cached Bank object is not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of System.String, System.Object)
      Dim result As New Dictionary(Of String, Object)(7)
      result("bankbranchno") = _bankbranchno
      result("bankno") = _bankno
      result("branchcode") = _branchcode
      result("branchname") = _branchname
      result("contacts") = _contacts
      result("swiftcode") = _swiftcode
      result("telnumbers") = _telnumbers

      Return result
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns missing from it are skipped.
    ''' GetInt32 and GetString follow IDataReader rules, so a column of another type can throw
    ''' rather than convert.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of System.String, System.Int32))

      Dim ord As Integer = 0

      If colidx.TryGetValue("bankbranchno", ord) Then
        ' A NULL key column becomes 0, because the key field is a plain Integer.
        If reader.IsDBNull(ord) Then
          _bankbranchno = 0
        Else
          _bankbranchno = reader.GetInt32(ord)
        End If
      End If

      If colidx.TryGetValue("bankno", ord) Then
        ' A NULL bankno stays Nothing, unlike the setter path, which also folds 0 into Nothing.
        If reader.IsDBNull(ord) Then
          _bankno = Nothing
        Else
          _bankno = reader.GetInt32(ord)
        End If
      End If

      If colidx.TryGetValue("branchcode", ord) Then
        If reader.IsDBNull(ord) Then
          _branchcode = Nothing
        Else
          _branchcode = reader.GetString(ord)
        End If
      End If

      If colidx.TryGetValue("branchname", ord) Then
        If reader.IsDBNull(ord) Then
          _branchname = Nothing
        Else
          _branchname = reader.GetString(ord)
        End If
      End If

      If colidx.TryGetValue("contacts", ord) Then
        If reader.IsDBNull(ord) Then
          _contacts = Nothing
        Else
          _contacts = reader.GetString(ord)
        End If
      End If

      If colidx.TryGetValue("swiftcode", ord) Then
        If reader.IsDBNull(ord) Then
          _swiftcode = Nothing
        Else
          _swiftcode = reader.GetString(ord)
        End If
      End If

      If colidx.TryGetValue("telnumbers", ord) Then
        If reader.IsDBNull(ord) Then
          _telnumbers = Nothing
        Else
          _telnumbers = reader.GetString(ord)
        End If
      End If

    End Sub

#End Region
  End Class

  ''' <summary>
  ''' Bank record keyed by bankno; C_Bankbranches.Bank loads objects of this type.
  ''' </summary>
  <System.Serializable(), DataContract()> _
  Public Class C_Banks
    Inherits DDbase
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
      Get
        Return "C_BANKS"
      End Get
    End Property

    ''' <summary>
    ''' Routes through the bankno setter, so PropertyModify and notification apply; a Nothing value
    ''' becomes 0.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
      Get
        Return Me.bankno
      End Get
      Set(value As Object)
        Me.bankno = CType(value, Integer)
      End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
      Get
        Return "bankno"
      End Get
    End Property


    Public ReadOnly Property bankno_NiceID As String
      Get
        Return bankno.ToString
      End Get
    End Property


    Private _bankno As Integer
    <DataMember()> _
    Public Overridable Property bankno() As Integer
      Get
        Return _bankno
      End Get
      Set(value As Integer)
        Dim haschanged As Boolean = False
        ' PropertyModify may replace the value before it is compared with the stored key.
        value = CType(PropertyModify("bankno", value), Integer)
        If _bankno <> value Then
          haschanged = True
        End If

        If haschanged Then
          _bankno = value
          Me.PropertyHasChanged("bankno")
        End If
      End Set
    End Property


    Private _description As String
    <DataMember()> _
    Public Overridable Property description() As String
      Get
        Return _description
      End Get
      Set(value As String)
        Dim haschanged As Boolean = False
        ' Text longer than 80 characters is cut, and the cut alone counts as a change even when
        ' the result equals the stored text.
        If value IsNot Nothing Then
          If value.Length > 80 Then
            value = value.Substring(0, 80)
            haschanged = True
          End If
        End If
        value = CType(PropertyModify("description", value), String)
        If value Is Nothing Then
          If Not _description Is Nothing Then
            haschanged = True
          End If
        Else
          If Not value.Equals(_description) Then
            haschanged = True
          End If
        End If

        If haschanged Then
          _description = value
          Me.PropertyHasChanged("description")
        End If
      End Set
    End Property


    Private _nota As String
    <DataMember()> _
    Public Overridable Property nota() As String
      Get
        Return _nota
      End Get
      Set(value As String)
        Dim haschanged As Boolean = False
        ' Same pattern as description, cut at 300 characters.
        If value IsNot Nothing Then
          If value.Length > 300 Then
            value = value.Substring(0, 300)
            haschanged = True
          End If
        End If
        value = CType(PropertyModify("nota", value), String)
        If value Is Nothing Then
          If Not _nota Is Nothing Then
            haschanged = True
          End If
        Else
          If Not value.Equals(_nota) Then
            haschanged = True
          End If
        End If

        If haschanged Then
          _nota = value
          Me.PropertyHasChanged("nota")
        End If
      End Set
    End Property

#Region " Base Code "


    ''' <summary>
    ''' Field map for SanitizeDictionary, listing all three columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim result As New Dictionary(Of String, Type)(3)
      result("bankno") = GetType(Integer)
      result("description") = GetType(String)
      result("nota") = GetType(String)

      Return result
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Fills fields directly without setter logic or notification; absent keys are left alone, and
    ''' DBNull becomes 0 for the key and Nothing for text.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of System.String, System.Object), Optional sanitize As Boolean = False)

      If sanitize = True Then
        dict = _SanitizeDictionary(dict)
      End If

      Dim val As Object = Nothing

      If dict.TryGetValue("bankno", val) Then
        If val Is DBNull.Value Then
          _bankno = 0
        Else
          _bankno = CType(val, system.int32)
        End If
      End If

      If dict.TryGetValue("description", val) Then
        If val Is DBNull.Value Then
          _description = Nothing
        Else
          _description = CType(val, system.string)
        End If
      End If

      If dict.TryGetValue("nota", val) Then
        If val Is DBNull.Value Then
          _nota = Nothing
        Else
          _nota = CType(val, system.string)
        End If
      End If

    End Sub

    ''' <summary>
    ''' Returns the three stored fields, with Nothing for empty text.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of System.String, System.Object)
      Dim result As New Dictionary(Of String, Object)(3)
      result("bankno") = _bankno
      result("description") = _description
      result("nota") = _nota

      Return result
    End Function

    ''' <summary>
    ''' Reads only columns present in colidx; a NULL key becomes 0 and NULL text becomes Nothing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of System.String, System.Int32))

      Dim ord As Integer = 0

      If colidx.TryGetValue("bankno", ord) Then
        If reader.IsDBNull(ord) Then
          _bankno = 0
        Else
          _bankno = reader.GetInt32(ord)
        End If
      End If

      If colidx.TryGetValue("description", ord) Then
        If reader.IsDBNull(ord) Then
          _description = Nothing
        Else
          _description = reader.GetString(ord)
        End If
      End If

      If colidx.TryGetValue("nota", ord) Then
        If reader.IsDBNull(ord) Then
          _nota = Nothing
        Else
          _nota = reader.GetString(ord)
        End If
      End If

    End Sub

#End Region
  End Class

End Namespace
