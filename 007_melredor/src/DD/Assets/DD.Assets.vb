' Maps the ASSETCATEGORY and ASSETDEPRECIATION tables onto two DDbase-derived record classes. Each
' property setter first normalises the incoming value by truncating, mapping zero to Nothing or
' clamping. It then passes the value through PropertyModify and calls PropertyHasChanged only when
' the stored field ends up different. The nullable branchno column links to a C_Branches record
' held in a separate cache field. The Branch property, loadBranch and setBranch keep that cache in
' step with the number, and the branchno setter clears it whenever the number changes. Rows come
' in through _FromDictionary or _FromSQLReader, which write fields directly without setter checks
' or notifications, and go out through _ToDictionary.
Imports melredor.DD.Common
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.Assets

  ''' <summary>
  ''' One asset category row, keyed by assetcategoryid, with an optional link to a branch record.
  ''' </summary>
  <Serializable(), DataContract()> Public Class Assetcategory
    Inherits DDbase

    ''' <summary>
    ''' PrimaryKey
    ''' </summary>
    Private _assetcategoryid As Integer
    Private _assetcategory As String

    ''' <summary>
    ''' Holds Nothing for "no branch"; the setter turns 0 into Nothing, so a zero never reaches this
    ''' field through the property.
    ''' </summary>
    Private _branchno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached branch record for _branchno. Nothing means either not yet loaded or no branch, and
    ''' the branchno setter resets it whenever the number changes.
    ''' </summary>
    Private _Branch As melredor.Common.C_Branches = Nothing
    Private _serverno As Integer

#Region " Method Overrides "
    ''' <summary>
    ''' The override members are marked IgnoreDataMember, so serialisation carries only the column
    ''' properties, not the table metadata.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
      Get
        Return "ASSETCATEGORY"
      End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
      Get
        ' The key is read and written through assetcategoryid, so setting __primarykey goes
        ' through that setter's PropertyModify and change notification; the Object value is
        ' converted to Integer implicitly.
        Return assetcategoryid
      End Get
      Set(ByVal value As Object)
        assetcategoryid = value
      End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
      Get
        Return "assetcategoryid"
      End Get
    End Property
#End Region

    Public ReadOnly Property assetcategoryid_NiceID As String
      Get
        Return assetcategoryid.ToString()
      End Get
    End Property

    ''' <summary>
    ''' Primary Key Field
    ''' </summary>
    <DataMember()>
    Public Overridable Property assetcategoryid As Integer
      Get
        Return _assetcategoryid
      End Get
      Set(ByVal value As Integer)
        Dim changed As Boolean = False
        ' The comparison below uses whatever PropertyModify returns. If it hands back the current
        ' value, no change is recorded.
        value = PropertyModify("assetcategoryid", value)
        If _assetcategoryid <> value Then
          changed = True
        End If
        If changed Then
          _assetcategoryid = value
          PropertyHasChanged("assetcategoryid")
        End If
      End Set
    End Property

    <DataMember()>
    Public Overridable Property assetcategory() As String
      Get
        Return _assetcategory
      End Get
      Set(ByVal value As String)
        Dim changed As Boolean = False
        If value IsNot Nothing Then
          ' A 45-character value keeps its first 40 characters. Truncation alone marks the
          ' property changed, so the notification fires even if the truncated text equals the
          ' stored text.
          If value.Length > 40 Then
            value = value.Substring(0, 40)
            changed = True
          End If
        End If
        value = PropertyModify("assetcategory", value)
        ' Nothing replacing a non-null value counts as a change. Otherwise String.Equals compares
        ' ordinally and case-sensitively, so "Tools" replacing "tools" is a change.
        If value Is Nothing Then
          If _assetcategory IsNot Nothing Then
            changed = True
          End If
        Else
          If Not value.Equals(_assetcategory) Then changed = True
        End If
        If changed Then
          _assetcategory = value
          PropertyHasChanged("assetcategory")
        End If
      End Set
    End Property

    <DataMember()>
    Public Overridable Property branchno() As Nullable(Of Integer)
      Get
        Return _branchno
      End Get
      Set(ByVal value As Nullable(Of Integer))
        ' Both Nothing and 0 end up as Nothing, so assigning branchno = 0 clears the branch link.
        If value Is Nothing Then
          value = Nothing
        ElseIf value = 0 Then
          value = Nothing
        End If
        Dim changed As Boolean = False
        value = PropertyModify("branchno", value)
        If value Is Nothing Then
          If _branchno IsNot Nothing Then
            changed = True
          End If
        Else
          If Not value.Equals(_branchno) Then changed = True
        End If
        If changed Then
          ' The branch must exist only when a context is attached, the value is non-null, the
          ' context is not loading and __checkForeignExists is set. A missing branch throws before
          ' any field is touched, so the object keeps its old state.
          If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso ((Not _ddx._loading) And __checkForeignExists) Then
            If _ddx.Exists(Of melredor.Common.C_Branches)(value) = False Then
              Throw New DatabaseNotFoundException($"C_BRANCHES #{value} Does Not Exist In Database [Assetcategory]")
            End If
          End If
          ' Dropping the cached record makes the next Branch access load the record for the new
          ' number instead of returning the old branch.
          _Branch = Nothing
          _branchno = value
          PropertyHasChanged("branchno")
        End If
      End Set
    End Property
    <IgnoreDataMember()>
    <JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
      Get
        ' With no branch number this returns Nothing without touching the cache. Otherwise a
        ' missing cache is filled on demand when __AutoLoad is set; if loadBranch then exits early
        ' because there is no context, Nothing is returned.
        If _branchno Is Nothing Then Return Nothing
        If _Branch Is Nothing Then
          If __AutoLoad Then
            loadBranch()
          Else
            Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
          End If
        End If
        Return _Branch
      End Get
    End Property
    Public ReadOnly Property branchno_NiceID As String
      Get
        If branchno Is Nothing Then Return Nothing
        Return branchno.ToString()
      End Get
    End Property
    ''' <summary>
    ''' Only checks whether a record is cached, not whether it matches the current _branchno.
    ''' </summary>
    Public Function isloadedBranch() As Boolean
      If _Branch Is Nothing Then
        Return False
      End If
      Return True
    End Function
    Public Sub unloadBranch()
      _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Steps run in this order: the context check, then the null-number check, then an early exit
    ''' when a cached record's key already equals _branchno and reload is False, and finally the
    ''' load. For example, with _branchno 7 and branch 7 cached it returns at once; with branch 5
    ''' cached it loads 7.
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
      Dim ddx As MelreDorContext = _ddx
      If ddx Is Nothing Then
        If __AutoLoad Then
          Exit Sub
        Else
          Throw New Exception("_ddx DataContext not set - loadBranch")
        End If
      End If
      If _branchno Is Nothing Then
        _Branch = Nothing
        Exit Sub
      End If
      If _Branch IsNot Nothing Then
        If reload = False Then
          If _Branch IsNot Nothing Then
            ' The empty Then branch lets a key mismatch fall through to the load below, while a
            ' match exits.
            If DirectCast(_Branch, melredor.DD.Common.C_Branches).__primarykey <> _branchno Then
            Else
              Exit Sub
            End If
          Else
            Exit Sub
          End If
        End If
      End If
      ' cached chooses the context's LoadCached over Load; both assign their result straight into
      ' the cache.
      If cached Then
        _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
      Else
        _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
      End If
    End Sub

    ''' <summary>
    ''' Sets the record and the number together, bypassing PropertyModify and the existence check.
    ''' The flag starts False only when the already-loaded record is this same instance. For a
    ''' non-null record it is then recomputed from the keys: with _branchno 3 and a record keyed 3
    ''' nothing is raised, while a record keyed 4 sets _branchno to 4 and raises. Passing Nothing
    ''' clears the number and always raises.
    ''' </summary>
    Public Sub setBranch(ob As melredor.Common.C_Branches)
      Dim pc As Boolean
      If isloadedBranch() Then If Me.Branch IsNot ob Then pc = True Else pc = False Else pc = True
      _Branch = ob
      If ob Is Nothing Then
        _branchno = Nothing
      Else
        If _branchno IsNot Nothing AndAlso _branchno = DirectCast(ob, melredor.DD.Common.C_Branches).__primarykey Then
          pc = False
        Else
          ' The record's key object is converted with Convert.ToInt32 to fit the Integer-based
          ' number field.
          _branchno = Convert.ToInt32(DirectCast(ob, melredor.DD.Common.C_Branches).__primarykey)
          pc = True
        End If
      End If
      If pc Then PropertyHasChanged("branchno")
    End Sub

    <DataMember()>
    Public Overridable Property serverno() As Integer
      Get
        Return _serverno
      End Get
      Set(ByVal value As Integer)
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

    ''' <summary>
    ''' Column-name-to-type map handed to DDbase.SanitizeDictionary; besides the four columns it
    ''' also carries a Branch entry.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim def As New Dictionary(Of String, Type)(4)
      def("assetcategoryid") = GetType(Integer)
      def("assetcategory") = GetType(String)
      def("branchno") = GetType(Nullable(Of Integer))
      def("Branch") = GetType(Nullable(Of Integer))
      def("serverno") = GetType(Integer)
      Return def
    End Function
    ''' <summary>
    ''' Shared and Shadows, so it is called on the class itself and hides the base member of the
    ''' same name.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes the fields directly, so no truncation, zero-to-Nothing mapping, existence check or
    ''' PropertyHasChanged happens, and the cached Branch is left as it is. Missing keys leave their
    ''' fields unchanged, and DBNull becomes 0 or Nothing.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim objectValue As Object = Nothing
      If dict.TryGetValue("assetcategoryid", objectValue) Then
        If objectValue Is System.DBNull.Value Then
          _assetcategoryid = 0
        Else
          ' CInt converts numeric strings and rounds fractional values to even, so 2.5 becomes 2.
          ' Non-numeric input throws InvalidCastException.
          _assetcategoryid = CInt(objectValue)
        End If
      End If
      If dict.TryGetValue("assetcategory", objectValue) Then
        If objectValue Is System.DBNull.Value Then
          _assetcategory = Nothing
        Else
          _assetcategory = CStr(objectValue)
        End If
      End If
      If dict.TryGetValue("branchno", objectValue) Then
        If objectValue Is System.DBNull.Value Then
          _branchno = Nothing
        Else
          _branchno = CType(objectValue, Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("serverno", objectValue) Then
        If objectValue Is System.DBNull.Value Then
          _serverno = 0
        Else
          _serverno = CInt(objectValue)
        End If
      End If
    End Sub
    ''' <summary>
    ''' Uses the same keys _FromDictionary reads, so the two round-trip. Null fields go in as
    ''' Nothing rather than DBNull, and the cached Branch record is not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
      Dim Dict As New Dictionary(Of String, Object)(4)
      Dict("assetcategoryid") = _assetcategoryid
      Dict("assetcategory") = _assetcategory
      Dict("branchno") = _branchno
      Dict("serverno") = _serverno
      Return Dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns absent from it are skipped.
    ''' GetInt32 and GetString expect the provider to return exactly those types for non-null
    ''' values.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
      Dim i As Integer = 0
      If colidx.TryGetValue("assetcategoryid", i) Then
        If reader.IsDBNull(i) Then
          _assetcategoryid = 0
        Else
          _assetcategoryid = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("assetcategory", i) Then
        If reader.IsDBNull(i) Then
          _assetcategory = Nothing
        Else
          _assetcategory = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("branchno", i) Then
        If reader.IsDBNull(i) Then
          _branchno = Nothing
        Else
          _branchno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("serverno", i) Then
        If reader.IsDBNull(i) Then
          _serverno = 0
        Else
          _serverno = reader.GetInt32(i)
        End If
      End If
    End Sub
  End Class

  ''' <summary>
  ''' One depreciation row keyed by id. It follows the same setter, branch-cache and loader patterns
  ''' as Assetcategory, plus a range-limited decimal.
  ''' </summary>
  <Serializable(), DataContract()> Public Class Assetdepreciation
    Inherits DDbase

    Private _id As Integer
    Private _branchno As Nullable(Of Integer)
    Private _Branch As melredor.Common.C_Branches = Nothing
    Private _depyears As Decimal
    Private _description As String

    Private _serverno As Integer

#Region " Method Overrides "
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
      Get
        Return "ASSETDEPRECIATION"
      End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
      Get
        ' As in Assetcategory, the key goes through the id setter, so PropertyModify and change
        ' notification apply.
        Return id
      End Get
      Set(ByVal value As Object)
        id = value
      End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
      Get
        Return "id"
      End Get
    End Property
#End Region

    Public ReadOnly Property id_NiceID As String
      Get
        Return id.ToString()
      End Get
    End Property

    ''' <summary>
    ''' Primary Key Field
    ''' </summary>
    <DataMember()>
    Public Overridable Property id As Integer
      Get
        Return _id
      End Get
      Set(ByVal value As Integer)
        Dim changed As Boolean = False
        value = PropertyModify("id", value)
        If _id <> value Then
          changed = True
        End If
        If changed Then
          _id = value
          PropertyHasChanged("id")
        End If
      End Set
    End Property

    <DataMember()>
    Public Overridable Property branchno() As Nullable(Of Integer)
      Get
        Return _branchno
      End Get
      Set(ByVal value As Nullable(Of Integer))
        ' Same zero-to-Nothing rule as Assetcategory: assigning 0 clears the branch.
        If value Is Nothing Then
          value = Nothing
        ElseIf value = 0 Then
          value = Nothing
        End If
        Dim changed As Boolean = False
        value = PropertyModify("branchno", value)
        If value Is Nothing Then
          If _branchno IsNot Nothing Then
            changed = True
          End If
        Else
          If Not value.Equals(_branchno) Then changed = True
        End If
        If changed Then
          ' The same conditional existence check as Assetcategory; only the table named in the
          ' exception message differs.
          If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso ((Not _ddx._loading) And __checkForeignExists) Then
            If _ddx.Exists(Of melredor.Common.C_Branches)(value) = False Then
              Throw New DatabaseNotFoundException($"C_BRANCHES #{value} Does Not Exist In Database [Assetdepreciation]")
            End If
          End If
          _Branch = Nothing
          _branchno = value
          PropertyHasChanged("branchno")
        End If
      End Set
    End Property
    <IgnoreDataMember(), JsonIgnore(), System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
      Get
        If _branchno Is Nothing Then Return Nothing
        If _Branch Is Nothing Then
          If __AutoLoad Then
            loadBranch()
          Else
            Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
          End If
        End If
        Return _Branch
      End Get
    End Property
    Public ReadOnly Property branchno_NiceID As String
      Get
        If branchno Is Nothing Then Return Nothing
        Return branchno.ToString()
      End Get
    End Property
    Public Function isloadedBranch() As Boolean
      If _Branch Is Nothing Then
        Return False
      End If
      Return True
    End Function
    Public Sub unloadBranch()
      _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Behaves like Assetcategory.loadBranch: it exits early when a matching record is cached and
    ''' reload is False.
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
      Dim ddx As MelreDorContext = _ddx
      If ddx Is Nothing Then
        If __AutoLoad Then
          Exit Sub
        Else
          Throw New Exception("_ddx DataContext not set - loadBranch")
        End If
      End If
      If _branchno Is Nothing Then
        _Branch = Nothing
        Exit Sub
      End If
      If _Branch IsNot Nothing Then
        If reload = False Then
          If _Branch IsNot Nothing Then
            If DirectCast(_Branch, melredor.DD.Common.C_Branches).__primarykey <> _branchno Then
            Else
              Exit Sub
            End If
          Else
            Exit Sub
          End If
        End If
      End If
      If cached Then
        _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
      Else
        _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
      End If
    End Sub

    ''' <summary>
    ''' Same flag logic as Assetcategory.setBranch: a record with the same key raises nothing, and
    ''' Nothing always raises.
    ''' </summary>
    Public Sub setBranch(ob As melredor.Common.C_Branches)
      Dim pc As Boolean
      If isloadedBranch() Then If Me.Branch IsNot ob Then pc = True Else pc = False Else pc = True
      _Branch = ob
      If ob Is Nothing Then
        _branchno = Nothing
      Else
        If _branchno IsNot Nothing AndAlso _branchno = DirectCast(ob, melredor.DD.Common.C_Branches).__primarykey Then
          pc = False
        Else
          _branchno = Convert.ToInt32(DirectCast(ob, melredor.DD.Common.C_Branches).__primarykey)
          pc = True
        End If
      End If
      If pc Then PropertyHasChanged("branchno")
    End Sub

    <DataMember()>
    Public Overridable Property depyears() As Decimal
      Get
        Return _depyears
      End Get
      Set(ByVal value As Decimal)
        Dim changed As Boolean = False
        ' Outside loading, a value above Main.MaxValuePrecisionScale(11, 2) is replaced by that
        ' bound. While the context is loading the raw value is kept, and with no context it is
        ' clamped. Unlike truncation in the string setters, clamping does not by itself mark a
        ' change; only the final comparison does.
        If value > Main.MaxValuePrecisionScale(11, 2) Then
          If _ddx IsNot Nothing Then
            If _ddx._loading Then
              'skip setting limit
            Else
              value = Main.MaxValuePrecisionScale(11, 2)
            End If
          Else
            value = Main.MaxValuePrecisionScale(11, 2)
          End If
        End If
        ' The lower bound from Main.MinValuePrecisionScale(11, 2) is applied under the same
        ' loading rule.
        If value < Main.MinValuePrecisionScale(11, 2) Then
          If _ddx IsNot Nothing Then
            If _ddx._loading Then
              'skip setting limit
            Else
              value = Main.MinValuePrecisionScale(11, 2)
            End If
          Else
            value = Main.MinValuePrecisionScale(11, 2)
          End If
        End If
        value = PropertyModify("depyears", value)
        If _depyears <> value Then
          changed = True
        End If
        If changed Then
          _depyears = value
          PropertyHasChanged("depyears")
        End If
      End Set
    End Property

    <DataMember()>
    Public Overridable Property description() As String
      Get
        Return _description
      End Get
      Set(ByVal value As String)
        Dim changed As Boolean = False
        If value IsNot Nothing Then
          ' A 70-character description keeps its first 60 characters, and the truncation marks the
          ' property changed.
          If value.Length > 60 Then
            value = value.Substring(0, 60)
            changed = True
          End If
        End If
        value = PropertyModify("description", value)
        If value Is Nothing Then
          If _description IsNot Nothing Then
            changed = True
          End If
        Else
          If Not value.Equals(_description) Then changed = True
        End If
        If changed Then
          _description = value
          PropertyHasChanged("description")
        End If
      End Set
    End Property

    <DataMember()>
    Public Overridable Property serverno() As Integer
      Get
        Return _serverno
      End Get
      Set(ByVal value As Integer)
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

    ''' <summary>
    ''' Same purpose as Assetcategory._Fields, including the extra Branch entry.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim def As New Dictionary(Of String, Type)(5)
      def("id") = GetType(Integer)
      def("branchno") = GetType(Nullable(Of Integer))
      def("Branch") = GetType(Nullable(Of Integer))
      def("depyears") = GetType(Decimal)
      def("description") = GetType(String)
      def("serverno") = GetType(Integer)
      Return def
    End Function
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Like Assetcategory._FromDictionary, fields are set directly, so depyears here is neither
    ''' clamped nor subject to notification.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim objectValue As Object = Nothing
      If dict.TryGetValue("id", objectValue) Then
        If objectValue Is System.DBNull.Value Then
          _id = 0
        Else
          _id = CInt(objectValue)
        End If
      End If
      If dict.TryGetValue("branchno", objectValue) Then
        If objectValue Is System.DBNull.Value Then
          _branchno = Nothing
        Else
          _branchno = CType(objectValue, Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("depyears", objectValue) Then
        If objectValue Is System.DBNull.Value Then
          _depyears = 0D
        Else
          ' CDec accepts any value convertible to Decimal, including numeric strings; other input
          ' throws InvalidCastException.
          _depyears = CDec(objectValue)
        End If
      End If
      If dict.TryGetValue("description", objectValue) Then
        If objectValue Is System.DBNull.Value Then
          _description = Nothing
        Else
          _description = CStr(objectValue)
        End If
      End If
      If dict.TryGetValue("serverno", objectValue) Then
        If objectValue Is System.DBNull.Value Then
          _serverno = 0
        Else
          _serverno = CInt(objectValue)
        End If
      End If
    End Sub
    ''' <summary>
    ''' Keys match _FromDictionary, so a dictionary from here can be read back unchanged.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
      Dim Dict As New Dictionary(Of String, Object)(5)
      Dict("id") = _id
      Dict("branchno") = _branchno
      Dict("depyears") = _depyears
      Dict("description") = _description
      Dict("serverno") = _serverno
      Return Dict
    End Function
    ''' <summary>
    ''' Same column-lookup pattern as Assetcategory._FromSQLReader.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
      Dim i As Integer = 0
      If colidx.TryGetValue("id", i) Then
        If reader.IsDBNull(i) Then
          _id = 0
        Else
          _id = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("branchno", i) Then
        If reader.IsDBNull(i) Then
          _branchno = Nothing
        Else
          _branchno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("depyears", i) Then
        If reader.IsDBNull(i) Then
          _depyears = 0D
        Else
          _depyears = reader.GetDecimal(i)
          ' The reader path caps depyears at the upper bound whether or not the context is
          ' loading, and applies no lower bound here.
          If _depyears > Main.MaxValuePrecisionScale(11, 2) Then
            _depyears = Main.MaxValuePrecisionScale(11, 2)
          End If
        End If
      End If
      If colidx.TryGetValue("description", i) Then
        If reader.IsDBNull(i) Then
          _description = Nothing
        Else
          _description = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("serverno", i) Then
        If reader.IsDBNull(i) Then
          _serverno = 0
        Else
          _serverno = reader.GetInt32(i)
        End If
      End If
    End Sub
  End Class

End Namespace
