' Holds one row of a read-only lookup that joins license records to the customer database master
' table, with each of sixteen columns held as a nullable property. A row is filled either from an
' IDataReader by _FromSQLReader, which uses a map from column name to ordinal, or from a
' name/value dictionary by _FromDictionary. _ToDictionary turns the same sixteen fields back into
' a dictionary. Both fill paths write the backing fields directly, so they raise no change
' notifications, while the public setters call PropertyHasChanged only when the value really
' differs. The class reports no table, primary key or key column, and its two SQL properties
' supply the select and count query text.
Imports FirebirdSql.Data.FirebirdClient
Imports melredor.Utils
Imports System.Text
Imports ServiceStack

Namespace Queries

  Public Class si_licensesall_lookup
    Inherits DDBaseGeneric(Of si_licensesall_lookup)

    ''' <summary>
    ''' Returns a fixed literal, the same for every instance; it is not computed here from the SQL
    ''' text below. IgnoreDataMember keeps this and the other double-underscore members out of
    ''' serialized output.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public ReadOnly Property __qhash As String
      Get
        Return "5fc4e7fc1985ad5b5da7c98b174d1f9c2351b145"
      End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
      Get
        ' No single table backs this row, because the data comes from a join.
        Return Nothing
      End Get
    End Property
    ''' <summary>
    ''' The getter always returns Nothing and the setter discards what it is given, so assigning a
    ''' key has no effect on the row.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey As Object
      Get
        Return Nothing
      End Get
      Set(value As Object)

      End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
      Get
        ' An empty column name, matching the absent primary key above.
        Return ""
      End Get
    End Property

    ''' <summary>
    ''' This backing field is written directly by _FromDictionary and _FromSQLReader. That skips the
    ''' change check and the PropertyHasChanged call that the public setter performs.
    ''' </summary>
    Private _licenseno As Integer?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property licenseno As Integer?
      Get
        Return _licenseno
      End Get
      Set(value As Integer?)
        ' A change is raised only when the old and new values differ. Nothing to Nothing is no
        ' change, a value to Nothing is a change, and otherwise Equals decides, so setting 5 over
        ' a stored 5 does nothing.
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _licenseno IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_licenseno) Then
          hasChanged = True
        End If
        If hasChanged Then
          ' The field is assigned before PropertyHasChanged is called, so anything reacting to the
          ' notification reads the new value.
          _licenseno = value
          PropertyHasChanged("licenseno")
        End If
      End Set
    End Property
    Private _customerno As Integer?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property customerno As Integer?
      Get
        Return _customerno
      End Get
      Set(value As Integer?)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _customerno IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_customerno) Then
          hasChanged = True
        End If
        If hasChanged Then
          _customerno = value
          PropertyHasChanged("customerno")
        End If
      End Set
    End Property
    Private _licensekey As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property licensekey As String
      Get
        Return _licensekey
      End Get
      Set(value As String)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _licensekey IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_licensekey) Then
          hasChanged = True
        End If
        If hasChanged Then
          _licensekey = value
          PropertyHasChanged("licensekey")
        End If
      End Set
    End Property
    Private _computercount As Integer?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property computercount As Integer?
      Get
        Return _computercount
      End Get
      Set(value As Integer?)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _computercount IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_computercount) Then
          hasChanged = True
        End If
        If hasChanged Then
          _computercount = value
          PropertyHasChanged("computercount")
        End If
      End Set
    End Property
    Private _companycount As Integer?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property companycount As Integer?
      Get
        Return _companycount
      End Get
      Set(value As Integer?)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _companycount IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_companycount) Then
          hasChanged = True
        End If
        If hasChanged Then
          _companycount = value
          PropertyHasChanged("companycount")
        End If
      End Set
    End Property
    Private _editionstr As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property editionstr As String
      Get
        Return _editionstr
      End Get
      Set(value As String)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _editionstr IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_editionstr) Then
          hasChanged = True
        End If
        If hasChanged Then
          _editionstr = value
          PropertyHasChanged("editionstr")
        End If
      End Set
    End Property
    Private _expirydate As Date?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property expirydate As Date?
      Get
        Return _expirydate
      End Get
      Set(value As Date?)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _expirydate IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_expirydate) Then
          hasChanged = True
        End If
        If hasChanged Then
          _expirydate = value
          PropertyHasChanged("expirydate")
        End If
      End Set
    End Property
    Private _nota As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property nota As String
      Get
        Return _nota
      End Get
      Set(value As String)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _nota IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_nota) Then
          hasChanged = True
        End If
        If hasChanged Then
          _nota = value
          PropertyHasChanged("nota")
        End If
      End Set
    End Property
    ''' <summary>
    ''' Stored as a nullable Short. When read from the database, it is converted from whatever
    ''' GetValue returns rather than through a typed getter.
    ''' </summary>
    Private _is_active As Short?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property is_active As Short?
      Get
        Return _is_active
      End Get
      Set(value As Short?)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _is_active IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_is_active) Then
          hasChanged = True
        End If
        If hasChanged Then
          _is_active = value
          PropertyHasChanged("is_active")
        End If
      End Set
    End Property
    Private _date_license_issued As Date?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property date_license_issued As Date?
      Get
        Return _date_license_issued
      End Get
      Set(value As Date?)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _date_license_issued IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_date_license_issued) Then
          hasChanged = True
        End If
        If hasChanged Then
          _date_license_issued = value
          PropertyHasChanged("date_license_issued")
        End If
      End Set
    End Property
    Private _serveruid As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property serveruid As String
      Get
        Return _serveruid
      End Get
      Set(value As String)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _serveruid IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_serveruid) Then
          hasChanged = True
        End If
        If hasChanged Then
          _serveruid = value
          PropertyHasChanged("serveruid")
        End If
      End Set
    End Property
    Private _revoked As Short?
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property revoked As Short?
      Get
        Return _revoked
      End Get
      Set(value As Short?)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _revoked IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_revoked) Then
          hasChanged = True
        End If
        If hasChanged Then
          _revoked = value
          PropertyHasChanged("revoked")
        End If
      End Set
    End Property
    Private _licensefile As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property licensefile As String
      Get
        Return _licensefile
      End Get
      Set(value As String)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _licensefile IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_licensefile) Then
          hasChanged = True
        End If
        If hasChanged Then
          _licensefile = value
          PropertyHasChanged("licensefile")
        End If
      End Set
    End Property
    Private _dbcode As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property dbcode As String
      Get
        Return _dbcode
      End Get
      Set(value As String)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _dbcode IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_dbcode) Then
          hasChanged = True
        End If
        If hasChanged Then
          _dbcode = value
          PropertyHasChanged("dbcode")
        End If
      End Set
    End Property
    Private _name As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property name As String
      Get
        Return _name
      End Get
      Set(value As String)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _name IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_name) Then
          hasChanged = True
        End If
        If hasChanged Then
          _name = value
          PropertyHasChanged("name")
        End If
      End Set
    End Property
    Private _modules As String
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property modules As String
      Get
        Return _modules
      End Get
      Set(value As String)
        Dim hasChanged As Boolean = False
        If value Is Nothing Then
          If _modules IsNot Nothing Then
            hasChanged = True
          End If
        ElseIf Not value.Equals(_modules) Then
          hasChanged = True
        End If
        If hasChanged Then
          _modules = value
          PropertyHasChanged("modules")
        End If
      End Set
    End Property
    ''' <summary>
    ''' Maps each column name to its CLR type. The initial capacity of 16 matches the sixteen
    ''' entries, and the names and types mirror the properties and the keys used by the other
    ''' methods.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim flds As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(16)
      flds("licenseno") = GetType(Integer?)
      flds("customerno") = GetType(Integer?)
      flds("licensekey") = GetType(String)
      flds("computercount") = GetType(Integer?)
      flds("companycount") = GetType(Integer?)
      flds("editionstr") = GetType(String)
      flds("expirydate") = GetType(Date?)
      flds("nota") = GetType(String)
      flds("is_active") = GetType(Short?)
      flds("date_license_issued") = GetType(Date?)
      flds("serveruid") = GetType(String)
      flds("revoked") = GetType(Short?)
      flds("licensefile") = GetType(String)
      flds("dbcode") = GetType(String)
      flds("name") = GetType(String)
      flds("modules") = GetType(String)
      Return flds
    End Function
    ''' <summary>
    ''' Copies values in by key, straight into the backing fields, so no change notifications fire.
    ''' A key that is missing leaves its field as it was, which means a partial dictionary updates
    ''' only the fields it names.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
      ' val is reused for every key. TryGetValue overwrites it on each call, so no value carries
      ' over from one key to the next.
      Dim val As Object = Nothing

      'Value Type Example
      If dict.TryGetValue("licenseno", val) Then
        ' DBNull.Value is mapped to Nothing. A plain Nothing in the dictionary also ends up as
        ' Nothing through the assignment in the Else branch, so both forms of null are accepted.
        If val Is DBNull.Value Then
          _licenseno = Nothing
        Else
          ' The Object is converted to the field's type by Visual Basic's implicit runtime
          ' conversion. For example, a boxed Integer 12 becomes 12; a value that cannot be
          ' converted raises an exception at run time.
          _licenseno = val
        End If
      End If
      'Value Type Example
      If dict.TryGetValue("customerno", val) Then
        If val Is DBNull.Value Then
          _customerno = Nothing
        Else
          _customerno = val
        End If
      End If
      'String Type Example
      If dict.TryGetValue("licensekey", val) Then
        If val Is DBNull.Value Then
          _licensekey = Nothing
        Else
          _licensekey = val
        End If
      End If
      'Value Type Example
      If dict.TryGetValue("computercount", val) Then
        If val Is DBNull.Value Then
          _computercount = Nothing
        Else
          _computercount = val
        End If
      End If
      'Value Type Example
      If dict.TryGetValue("companycount", val) Then
        If val Is DBNull.Value Then
          _companycount = Nothing
        Else
          _companycount = val
        End If
      End If
      'String Type Example
      If dict.TryGetValue("editionstr", val) Then
        If val Is DBNull.Value Then
          _editionstr = Nothing
        Else
          _editionstr = val
        End If
      End If
      'Value Type Example
      If dict.TryGetValue("expirydate", val) Then
        If val Is DBNull.Value Then
          _expirydate = Nothing
        Else
          _expirydate = val
        End If
      End If
      'String Type Example
      If dict.TryGetValue("nota", val) Then
        If val Is DBNull.Value Then
          _nota = Nothing
        Else
          _nota = val
        End If
      End If
      'Value Type Example
      If dict.TryGetValue("is_active", val) Then
        If val Is DBNull.Value Then
          _is_active = Nothing
        Else
          ' The same implicit conversion narrows a numeric value to Short. For example, a boxed
          ' Integer 1 becomes 1S, while a value outside the Short range fails the conversion.
          _is_active = val
        End If
      End If
      'Value Type Example
      If dict.TryGetValue("date_license_issued", val) Then
        If val Is DBNull.Value Then
          _date_license_issued = Nothing
        Else
          _date_license_issued = val
        End If
      End If
      'String Type Example
      If dict.TryGetValue("serveruid", val) Then
        If val Is DBNull.Value Then
          _serveruid = Nothing
        Else
          _serveruid = val
        End If
      End If
      'Value Type Example
      If dict.TryGetValue("revoked", val) Then
        If val Is DBNull.Value Then
          _revoked = Nothing
        Else
          _revoked = val
        End If
      End If
      'String Type Example
      If dict.TryGetValue("licensefile", val) Then
        If val Is DBNull.Value Then
          _licensefile = Nothing
        Else
          _licensefile = val
        End If
      End If
      'String Type Example
      If dict.TryGetValue("dbcode", val) Then
        If val Is DBNull.Value Then
          _dbcode = Nothing
        Else
          _dbcode = val
        End If
      End If
      'String Type Example
      If dict.TryGetValue("name", val) Then
        If val Is DBNull.Value Then
          _name = Nothing
        Else
          _name = val
        End If
      End If
      'String Type Example
      If dict.TryGetValue("modules", val) Then
        If val Is DBNull.Value Then
          _modules = Nothing
        Else
          _modules = val
        End If
      End If
    End Sub

    ''' <summary>
    ''' Always emits all sixteen keys, using the same names that _FromDictionary reads, so its
    ''' output can be fed straight back in. Null fields are stored as Nothing, not DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(16)
      ' Boxing a nullable that holds a value stores the plain Integer, and boxing an empty
      ' nullable stores Nothing.
      dict("licenseno") = _licenseno
      dict("customerno") = _customerno
      dict("licensekey") = _licensekey
      dict("computercount") = _computercount
      dict("companycount") = _companycount
      dict("editionstr") = _editionstr
      dict("expirydate") = _expirydate
      dict("nota") = _nota
      dict("is_active") = _is_active
      dict("date_license_issued") = _date_license_issued
      dict("serveruid") = _serveruid
      dict("revoked") = _revoked
      dict("licensefile") = _licensefile
      dict("dbcode") = _dbcode
      dict("name") = _name
      dict("modules") = _modules
      Return dict
    End Function
    ''' <summary>
    ''' colidx maps a column name to its ordinal in reader. A name missing from the map leaves its
    ''' field untouched. With the default comparer, only these exact lowercase keys match.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
      ' idx is reused for each column; TryGetValue sets it before it is read.
      Dim idx As Integer = 0
      If colidx.TryGetValue("licenseno", idx) Then
        ' Typed getters such as GetInt32 cannot return a null, so IsDBNull is checked first and a
        ' database NULL becomes Nothing.
        If reader.IsDBNull(idx) Then
          _licenseno = Nothing
        Else
          ' GetInt32 expects the column to hold a 32-bit integer; no other conversion is done on
          ' this path.
          _licenseno = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("customerno", idx) Then
        If reader.IsDBNull(idx) Then
          _customerno = Nothing
        Else
          _customerno = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("licensekey", idx) Then
        If reader.IsDBNull(idx) Then
          _licensekey = Nothing
        Else
          _licensekey = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("computercount", idx) Then
        If reader.IsDBNull(idx) Then
          _computercount = Nothing
        Else
          _computercount = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("companycount", idx) Then
        If reader.IsDBNull(idx) Then
          _companycount = Nothing
        Else
          _companycount = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("editionstr", idx) Then
        If reader.IsDBNull(idx) Then
          _editionstr = Nothing
        Else
          _editionstr = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("expirydate", idx) Then
        If reader.IsDBNull(idx) Then
          _expirydate = Nothing
        Else
          ' GetDateTime fills the nullable Date directly, without checking the change state.
          _expirydate = reader.GetDateTime(idx)
        End If
      End If
      If colidx.TryGetValue("nota", idx) Then
        If reader.IsDBNull(idx) Then
          _nota = Nothing
        Else
          _nota = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("is_active", idx) Then
        If reader.IsDBNull(idx) Then
          _is_active = Nothing
        Else
          ' GetValue returns an Object, which is converted to Short? by the same implicit
          ' conversion that _FromDictionary uses.
          _is_active = reader.GetValue(idx)
        End If
      End If
      If colidx.TryGetValue("date_license_issued", idx) Then
        If reader.IsDBNull(idx) Then
          _date_license_issued = Nothing
        Else
          _date_license_issued = reader.GetDateTime(idx)
        End If
      End If
      If colidx.TryGetValue("serveruid", idx) Then
        If reader.IsDBNull(idx) Then
          _serveruid = Nothing
        Else
          _serveruid = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("revoked", idx) Then
        If reader.IsDBNull(idx) Then
          _revoked = Nothing
        Else
          _revoked = reader.GetValue(idx)
        End If
      End If
      If colidx.TryGetValue("licensefile", idx) Then
        If reader.IsDBNull(idx) Then
          _licensefile = Nothing
        Else
          _licensefile = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("dbcode", idx) Then
        If reader.IsDBNull(idx) Then
          _dbcode = Nothing
        Else
          _dbcode = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("name", idx) Then
        If reader.IsDBNull(idx) Then
          _name = Nothing
        Else
          _name = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("modules", idx) Then
        If reader.IsDBNull(idx) Then
          _modules = Nothing
        Else
          _modules = reader.GetString(idx)
        End If
      End If
    End Sub
    ''' <summary>
    ''' Lists every license that has a matching DBMASTER row, joined on customer number. Thanks to
    ''' the INNER JOIN, a license with no matching customer is left out, and a customer number that
    ''' matches several DBMASTER rows repeats the license once per match. The modules column is a
    ''' constant literal, so every row carries the same value for it.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
      Get
        ' The CDATA section inside the XML literal keeps the SQL text verbatim, with line breaks
        ' and indentation, without needing XML escaping.
        Dim sql = <sql><![CDATA[SELECT
  SI_LICENSE.LICENSENO,
  SI_LICENSE.CUSTOMERNO,
  SI_LICENSE.LICENSEKEY,
  SI_LICENSE.COMPUTERCOUNT,
  SI_LICENSE.COMPANYCOUNT,
  SI_LICENSE.EDITIONSTR,
  SI_LICENSE.EXPIRYDATE,
  SI_LICENSE.NOTA,
  SI_LICENSE.IS_ACTIVE,
  SI_LICENSE.DATE_LICENSE_ISSUED,
  SI_LICENSE.SERVERUID,
  SI_LICENSE.REVOKED,
  SI_LICENSE.LICENSEFILE,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  '' as modules
FROM
  SI_LICENSE
  INNER JOIN DBMASTER ON SI_LICENSE.CUSTOMERNO = DBMASTER.CUSTNO]]></>
        ' Value returns the CDATA text as a plain string.
        Return sql.Value
      End Get
    End Property
    ''' <summary>
    ''' Wraps a copy of the select above in a derived table, so the count matches the rows the
    ''' select returns, join duplicates included. The two query texts are separate literals, so a
    ''' change to one has to be repeated in the other.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
      Get
        Dim sql = <sql><![CDATA[SELECT count(*) FROM (SELECT
  SI_LICENSE.LICENSENO,
  SI_LICENSE.CUSTOMERNO,
  SI_LICENSE.LICENSEKEY,
  SI_LICENSE.COMPUTERCOUNT,
  SI_LICENSE.COMPANYCOUNT,
  SI_LICENSE.EDITIONSTR,
  SI_LICENSE.EXPIRYDATE,
  SI_LICENSE.NOTA,
  SI_LICENSE.IS_ACTIVE,
  SI_LICENSE.DATE_LICENSE_ISSUED,
  SI_LICENSE.SERVERUID,
  SI_LICENSE.REVOKED,
  SI_LICENSE.LICENSEFILE,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  '' as modules
FROM
  SI_LICENSE
  INNER JOIN DBMASTER ON SI_LICENSE.CUSTOMERNO = DBMASTER.CUSTNO)]]></>
        Return sql.Value
      End Get
    End Property
  End Class

End Namespace
