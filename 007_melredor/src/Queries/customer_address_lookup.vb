' Defines a read-only query over customers joined to their addresses, and a row type that holds
' one result row. The query class takes a context and sets fast read-only mode in its constructor.
' Its shared All helper builds, runs and returns the bound list in one call. Rows are filled from
' a data reader or a dictionary keyed by column name, and both loaders write the backing fields
' directly. The public setters raise a change notification only when the value really differs, and
' the row type overrides the select and count SQL properties while reporting no table or key.
Imports melredor.Utils

Namespace Queries

Public Class customer_address_lookup_qry
  Inherits MelreDorQuery(Of customer_address_lookup)


  Public Sub New(ByVal ddx As MelreDorContext)
    MyBase.New(ddx)

    ' The flag is set inside the constructor, so it is already in place before Run is ever called
    ' on the instance.
    Me._readonly_fast_mode = True

  End Sub

  ' Convenience function, when only One query (Not a Load All - Modeling) is needed.
  Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of customer_address_lookup)
    ' Each call builds its own query object, so separate calls share no query state; Run is called
    ' before List is read so the returned list holds the executed query's rows.
    Dim q As New customer_address_lookup_qry(ddx)
    Call q.Run()
    Return q.List

  End Function


End Class

''' <summary>
''' One instance per result row. Because the address join yields one row per address, the same
''' custno can appear in several rows, which matches the missing table name and primary key below.
''' </summary>
Public Class customer_address_lookup
  ' Generated class for Query:

  Inherits DDBaseGeneric(Of customer_address_lookup)

  <Runtime.Serialization.IgnoreDataMember()> _
  Public ReadOnly Property __qhash As String
    Get
      Return "b3d64127849bf2f8ea7bd3e1adc94159855421f0"
    End Get
  End Property


  <Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __table As String
    Get
      ' No single table backs this row, so Nothing is returned instead of a table name.
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Reads always give Nothing and the setter discards its value, so assigning a key leaves the row
  ''' unchanged.
  ''' </summary>
  <Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides Property __primarykey As Object
    Get
      Return Nothing
    End Get
    Set(value As Object)
        
    End Set
  End Property

  <Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      ' An empty string, not Nothing, is returned for the key column name.
      Return ""
    End Get
  End Property

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property custno As System.Nullable(Of Int32)
    Get
      Return _custno
    End Get
    Set(value As System.Nullable(Of Int32))
      ' For the nullable, Is Nothing tests for no value. Equals against an empty current field
      ' compares with Nothing and returns False, so 5 over Nothing is a change, 5 over 5 is not,
      ' and Nothing over Nothing is not.
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _custno Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_custno) Then
          hc = True
        End If
      End If
      If hc Then
        _custno = value
        ' The field is updated before the notification, so handlers that read custno see the new
        ' value.
        PropertyHasChanged("custno")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Written directly by _FromDictionary and _FromSQLReader, which bypass the setter and its
  ''' notification.
  ''' </summary>
  Private _custno As System.Nullable(Of Int32)

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property dbcode As String
    Get
      Return _dbcode
    End Get
    Set(value As String)
      ' String.Equals is ordinal and case-sensitive, so "abc" to "ABC" counts as a change. An
      ' empty string replacing Nothing, or the reverse, also counts.
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _dbcode Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_dbcode) Then
          hc = True
        End If
      End If
      If hc Then
        _dbcode = value
        PropertyHasChanged("dbcode")
      End If
    End Set
  End Property
  Private _dbcode As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property customer_name As String
    Get
      Return _customer_name
    End Get
    Set(value As String)
      ' Same change test as dbcode: only a differing value updates the field and raises the
      ' notification; the remaining string properties follow this pattern too.
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _customer_name Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_customer_name) Then
          hc = True
        End If
      End If
      If hc Then
        _customer_name = value
        PropertyHasChanged("customer_name")
      End If
    End Set
  End Property
  Private _customer_name As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property aktief As Boolean
    Get
      Return _aktief
    End Get
    Set(value As Boolean)
      Dim hc As Boolean = False
      ' A Boolean has no null state, so plain inequality decides. Setting False on a new row
      ' raises nothing, since the field starts as False.
      If Not _aktief = value Then
        hc = True
      End If
      If hc Then
        _aktief = value
        PropertyHasChanged("aktief")
      End If
    End Set
  End Property
  Private _aktief As Boolean

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property add1 As String
    Get
      Return _add1
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _add1 Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_add1) Then
          hc = True
        End If
      End If
      If hc Then
        _add1 = value
        PropertyHasChanged("add1")
      End If
    End Set
  End Property
  Private _add1 As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property add2 As String
    Get
      Return _add2
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _add2 Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_add2) Then
          hc = True
        End If
      End If
      If hc Then
        _add2 = value
        PropertyHasChanged("add2")
      End If
    End Set
  End Property
  Private _add2 As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property add3 As String
    Get
      Return _add3
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _add3 Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_add3) Then
          hc = True
        End If
      End If
      If hc Then
        _add3 = value
        PropertyHasChanged("add3")
      End If
    End Set
  End Property
  Private _add3 As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property suburb As String
    Get
      Return _suburb
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _suburb Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_suburb) Then
          hc = True
        End If
      End If
      If hc Then
        _suburb = value
        PropertyHasChanged("suburb")
      End If
    End Set
  End Property
  Private _suburb As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property town As String
    Get
      Return _town
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _town Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_town) Then
          hc = True
        End If
      End If
      If hc Then
        _town = value
        PropertyHasChanged("town")
      End If
    End Set
  End Property
  Private _town As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property province As String
    Get
      Return _province
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _province Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_province) Then
          hc = True
        End If
      End If
      If hc Then
        _province = value
        PropertyHasChanged("province")
      End If
    End Set
  End Property
  Private _province As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property countryname As String
    Get
      Return _countryname
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _countryname Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_countryname) Then
          hc = True
        End If
      End If
      If hc Then
        _countryname = value
        PropertyHasChanged("countryname")
      End If
    End Set
  End Property
  Private _countryname As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property zipcode As String
    Get
      Return _zipcode
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _zipcode Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_zipcode) Then
          hc = True
        End If
      End If
      If hc Then
        _zipcode = value
        PropertyHasChanged("zipcode")
      End If
    End Set
  End Property
  Private _zipcode As String

            
  <Runtime.Serialization.DataMember()> _
  Public Overridable Property addresstype As String
    Get
      Return _addresstype
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If Not _addresstype Is Nothing Then
          hc = True
        End If
      Else
        If Not value.Equals(_addresstype) Then
          hc = True
        End If
      End If
      If hc Then
        _addresstype = value
        PropertyHasChanged("addresstype")
      End If
    End Set
  End Property
  Private _addresstype As String

    ''' <summary>
    ''' Lists the thirteen columns with their .NET types, one per property; the initial capacity of
    ''' 13 equals the entry count. The keys must stay in step with the ones used by _FromDictionary,
    ''' _ToDictionary and _FromSQLReader when a column is added.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
    Dim ret As New Dictionary(Of String, Type)(13)
    ret("custno") = GetType(System.Nullable(Of Int32))
    ret("dbcode") = GetType(String)
    ret("customer_name") = GetType(String)
    ret("aktief") = GetType(Boolean)
    ret("add1") = GetType(String)
    ret("add2") = GetType(String)
    ret("add3") = GetType(String)
    ret("suburb") = GetType(String)
    ret("town") = GetType(String)
    ret("province") = GetType(String)
    ret("countryname") = GetType(String)
    ret("zipcode") = GetType(String)
    ret("addresstype") = GetType(String)
    Return ret
  End Function


    ''' <summary>
    ''' Assigns backing fields directly, so no change notifications are raised. A key missing from
    ''' dict leaves that field as it was, and a DBNull entry clears it.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    Dim o As Object = Nothing
        If dict.TryGetValue("custno", o) Then
            If o Is DBNull.Value Then
                Me._custno = Nothing
            Else
                ' DirectCast accepts a boxed Int32 or Nothing; a boxed value of another type, such
                ' as Long, throws InvalidCastException.
                Me._custno = DirectCast(o, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("dbcode", o) Then
            If o Is DBNull.Value Then
                Me._dbcode = Nothing
            Else
                ' CStr converts non-string values too, so a number in the dictionary becomes its
                ' text form.
                Me._dbcode = CStr(o)
            End If
        End If
        If dict.TryGetValue("customer_name", o) Then
            If o Is DBNull.Value Then
                Me._customer_name = Nothing
            Else
                Me._customer_name = CStr(o)
            End If
        End If
        If dict.TryGetValue("aktief", o) Then
            If o Is DBNull.Value Then
                ' Assigning Nothing to a Boolean stores False, so a DBNull aktief reads back as
                ' False.
                Me._aktief = Nothing
            Else
                ' CBool also converts numbers and strings: 0 gives False, 1 gives True, and "True"
                ' gives True.
                Me._aktief = CBool(o)
            End If
        End If
        If dict.TryGetValue("add1", o) Then
            If o Is DBNull.Value Then
                Me._add1 = Nothing
            Else
                Me._add1 = CStr(o)
            End If
        End If
        If dict.TryGetValue("add2", o) Then
            If o Is DBNull.Value Then
                Me._add2 = Nothing
            Else
                Me._add2 = CStr(o)
            End If
        End If
        If dict.TryGetValue("add3", o) Then
            If o Is DBNull.Value Then
                Me._add3 = Nothing
            Else
                Me._add3 = CStr(o)
            End If
        End If
        If dict.TryGetValue("suburb", o) Then
            If o Is DBNull.Value Then
                Me._suburb = Nothing
            Else
                Me._suburb = CStr(o)
            End If
        End If
        If dict.TryGetValue("town", o) Then
            If o Is DBNull.Value Then
                Me._town = Nothing
            Else
                Me._town = CStr(o)
            End If
        End If
        If dict.TryGetValue("province", o) Then
            If o Is DBNull.Value Then
                Me._province = Nothing
            Else
                Me._province = CStr(o)
            End If
        End If
        If dict.TryGetValue("countryname", o) Then
            If o Is DBNull.Value Then
                Me._countryname = Nothing
            Else
                Me._countryname = CStr(o)
            End If
        End If
        If dict.TryGetValue("zipcode", o) Then
            If o Is DBNull.Value Then
                Me._zipcode = Nothing
            Else
                Me._zipcode = CStr(o)
            End If
        End If
        If dict.TryGetValue("addresstype", o) Then
            If o Is DBNull.Value Then
                Me._addresstype = Nothing
            Else
                Me._addresstype = CStr(o)
            End If
        End If
    End Sub

  ''' <summary>
  ''' Copies the backing fields into a 13-entry dictionary with the same keys _FromDictionary reads.
  ''' A custno with no value boxes to Nothing, not DBNull, and aktief always holds a Boolean.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of System.String, Object)(13)
        ret("custno") = Me._custno
        ret("dbcode") = Me._dbcode
        ret("customer_name") = Me._customer_name
        ret("aktief") = Me._aktief
        ret("add1") = Me._add1
        ret("add2") = Me._add2
        ret("add3") = Me._add3
        ret("suburb") = Me._suburb
        ret("town") = Me._town
        ret("province") = Me._province
        ret("countryname") = Me._countryname
        ret("zipcode") = Me._zipcode
        ret("addresstype") = Me._addresstype
    Return ret
    End Function


    ''' <summary>
    ''' colidx maps column names to reader ordinals, so the reader is indexed by position. Columns
    ''' absent from colidx leave their field unchanged, and fields are written directly, so no
    ''' change notifications fire.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of System.String, Int32))
    Dim ordinal As Int32 = 0
    If colidx.TryGetValue("custno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _custno = Nothing
            Else
                ' GetInt32 performs no conversion, so the column must already be a 32-bit integer.
                _custno = reader.GetInt32(ordinal)
            End If
        End If
    If colidx.TryGetValue("dbcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _dbcode = Nothing
            Else
                ' GetString likewise expects a string column; a DBNull is caught by the IsDBNull
                ' check above before this call is reached.
                _dbcode = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("customer_name", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _customer_name = Nothing
            Else
                _customer_name = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("aktief", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                ' As in _FromDictionary, a null column stores False.
                _aktief = Nothing
            Else
                _aktief = reader.GetBoolean(ordinal)
            End If
        End If
    If colidx.TryGetValue("add1", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _add1 = Nothing
            Else
                _add1 = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("add2", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _add2 = Nothing
            Else
                _add2 = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("add3", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _add3 = Nothing
            Else
                _add3 = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("suburb", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _suburb = Nothing
            Else
                _suburb = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("town", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _town = Nothing
            Else
                _town = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("province", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _province = Nothing
            Else
                _province = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("countryname", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _countryname = Nothing
            Else
                _countryname = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("zipcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _zipcode = Nothing
            Else
                _zipcode = reader.GetString(ordinal)
            End If
        End If
    If colidx.TryGetValue("addresstype", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _addresstype = Nothing
            Else
                _addresstype = reader.GetString(ordinal)
            End If
        End If
  End Sub

  <Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __SQL_Select_All As String
    Get
      ' The XML literal with CDATA holds the multi-line SQL as written, and .Value returns the
      ' plain text. The inner join drops customers with no address and repeats a customer once per
      ' address, while the left joins keep every address row and return null for any lookup
      ' without a match. The country comes from the address's own country number and falls back to
      ' the province's when that is null: with an address countryno of null and a province
      ' countryno of 3, country 3's name is shown.
      Return <sql><![CDATA[select 
  DBMASTER.CUSTNO,
  DBMASTER.DBCODE,
  DBMASTER.NAME AS customer_name,
  DBMASTER.AKTIEF,            

  DBMASTERADDRESS.ADD1,
  DBMASTERADDRESS.ADD2,
  DBMASTERADDRESS.ADD3,   
  C_SUBURB.suburb,
  C_TOWN.TOWN,
  C_PROVINCE.PROVINCE,
  c_country.COUNTRYNAME,    
  DBMASTERADDRESS.ZIPCODE,
  C_ADDRESSTYPE.DESCRIPTION as ADDRESSTYPE

from
DBMASTER
inner join DBMASTERADDRESS on (DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO)
left join C_ADDRESSTYPE on (DBMASTERADDRESS.ADDRESSTYPENO = C_ADDRESSTYPE.ADDRESSTYPENO)
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_PROVINCE ON C_PROVINCE.PROVINCENO = DBMASTERADDRESS.PROVINCENO
  LEFT JOIN c_country on c_country.countryno = coalesce(DBMASTERADDRESS.countryno,C_PROVINCE.countryno)]]></sql>.Value
    End Get
  End Property

  <Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __SQL_Count_All() As String
    Get
      ' Wraps the full select as a subquery, so the count equals the rows the select returns,
      ' per-address repeats included. The inner text must stay identical to __SQL_Select_All or
      ' the two will disagree.
      Return <sql><![CDATA[SELECT count(*) FROM (select 
  DBMASTER.CUSTNO,
  DBMASTER.DBCODE,
  DBMASTER.NAME AS customer_name,
  DBMASTER.AKTIEF,            

  DBMASTERADDRESS.ADD1,
  DBMASTERADDRESS.ADD2,
  DBMASTERADDRESS.ADD3,   
  C_SUBURB.suburb,
  C_TOWN.TOWN,
  C_PROVINCE.PROVINCE,
  c_country.COUNTRYNAME,    
  DBMASTERADDRESS.ZIPCODE,
  C_ADDRESSTYPE.DESCRIPTION as ADDRESSTYPE

from
DBMASTER
inner join DBMASTERADDRESS on (DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO)
left join C_ADDRESSTYPE on (DBMASTERADDRESS.ADDRESSTYPENO = C_ADDRESSTYPE.ADDRESSTYPENO)
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_PROVINCE ON C_PROVINCE.PROVINCENO = DBMASTERADDRESS.PROVINCENO
  LEFT JOIN c_country on c_country.countryno = coalesce(DBMASTERADDRESS.countryno,C_PROVINCE.countryno))]]></sql>.Value
    End Get
  End Property

End Class


End Namespace
