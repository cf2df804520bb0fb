' Represents one C_COUNTRY row combined with its matching C_CURRENCY row, so country codes and
' currency formatting data come back as a single object. The SQL joins the two tables with a LEFT
' JOIN, so a country with no matching currency still produces a row, with every currency column
' NULL. Loading works in two ways: _FromSQLReader reads reader columns found by name in a
' column-index map, and _FromDictionary accepts name/value pairs. Both write the backing fields
' without raising change notifications. Afterward the setters handle edits, raising
' PropertyHasChanged only when a value really changes, and _ToDictionary exports the same thirteen
' names.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' A projection over two tables, so it reports no table and no key.
''' </summary>
Public Class common_country_ext
    Inherits DDBaseGeneric(Of common_country_ext)

    ''' <summary>
    ''' Returns a fixed string that IgnoreDataMember keeps out of serialization, along with the
    ''' other bookkeeping properties here.
    ''' </summary>
    <IgnoreDataMember()> _
    Public ReadOnly Property __qhash As String
        Get
            Return "e89dc54b2943e512ec61165c247918a035c1adbe"
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing because the data comes from a join rather than from one mapped table.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The setter ignores its argument, so reading the key after any assignment still yields
    ''' Nothing.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)

        End Set
    End Property
    ''' <summary>
    ''' Supplies no key column name, to match the keyless projection.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Comes from C_COUNTRY.COUNTRYNO. Going from Nothing to Nothing, or to the same number,
    ''' changes nothing and raises no PropertyHasChanged.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property countryno As Nullable(Of System.Int32)
        Get
            Return _countryno
        End Get
        Set(value As Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _countryno.HasValue Then changed = True
            Else
                If Not value.Equals(_countryno) Then changed = True
            End If
            If changed Then
                _countryno = value
                PropertyHasChanged("countryno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Ordinal, case-sensitive string comparison, so changing "France" to "FRANCE" counts as a
    ''' change and raises a notification.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property countryname As String
        Get
            Return _countryname
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _countryname IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_countryname) Then changed = True
            End If
            If changed Then
                _countryname = value
                PropertyHasChanged("countryname")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Comes from C_COUNTRY.ISOCODE2. Assigning Nothing over a stored value is a change, and
    ''' assigning Nothing over Nothing is not.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property isocode2 As String
        Get
            Return _isocode2
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _isocode2 IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_isocode2) Then changed = True
            End If
            If changed Then
                _isocode2 = value
                PropertyHasChanged("isocode2")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Comes from C_COUNTRY.ISOCODE3 and follows the same change rule as the other string
    ''' properties.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property isocode3 As String
        Get
            Return _isocode3
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _isocode3 IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_isocode3) Then changed = True
            End If
            If changed Then
                _isocode3 = value
                PropertyHasChanged("isocode3")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Held as a String, so values such as "+33" keep their formatting exactly as stored.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property phonecode As String
        Get
            Return _phonecode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _phonecode IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_phonecode) Then changed = True
            End If
            If changed Then
                _phonecode = value
                PropertyHasChanged("phonecode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Comes from C_COUNTRY.UNCODE and is held as a String, not a number.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property uncode As String
        Get
            Return _uncode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _uncode IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_uncode) Then changed = True
            End If
            If changed Then
                _uncode = value
                PropertyHasChanged("uncode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from C_CURRENCY.CURRENCYNO, not from C_COUNTRY. A country whose CURRENCYNO matches no
    ''' currency row therefore loads this as Nothing, even if the country row holds a number.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property currencyno As Nullable(Of System.Int32)
        Get
            Return _currencyno
        End Get
        Set(value As Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _currencyno.HasValue Then changed = True
            Else
                If Not value.Equals(_currencyno) Then changed = True
            End If
            If changed Then
                _currencyno = value
                PropertyHasChanged("currencyno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A currency column, so it is Nothing for any country left without a currency by the LEFT
    ''' JOIN.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property decimalplaces As Nullable(Of System.Int32)
        Get
            Return _decimalplaces
        End Get
        Set(value As Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _decimalplaces.HasValue Then changed = True
            Else
                If Not value.Equals(_decimalplaces) Then changed = True
            End If
            If changed Then
                _decimalplaces = value
                PropertyHasChanged("decimalplaces")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A currency formatting field. It becomes Nothing when no currency row matched.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property decimalseparator As String
        Get
            Return _decimalseparator
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _decimalseparator IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_decimalseparator) Then changed = True
            End If
            If changed Then
                _decimalseparator = value
                PropertyHasChanged("decimalseparator")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Maps to C_CURRENCY.SYMBOL_, including the trailing underscore from the column name.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property symbol_ As String
        Get
            Return _symbol_
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _symbol_ IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_symbol_) Then changed = True
            End If
            If changed Then
                _symbol_ = value
                PropertyHasChanged("symbol_")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Follows the C_CURRENCY.THOUSANDSEPERATOR column name exactly. Renaming it would break the
    ''' dictionary and reader lookups that use this key.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property thousandseperator As String
        Get
            Return _thousandseperator
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _thousandseperator IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_thousandseperator) Then changed = True
            End If
            If changed Then
                _thousandseperator = value
                PropertyHasChanged("thousandseperator")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Comes from C_CURRENCY.ISO_CURRENCY_CODE, and is Nothing when no currency matched.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property iso_currency_code As String
        Get
            Return _iso_currency_code
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _iso_currency_code IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_iso_currency_code) Then changed = True
            End If
            If changed Then
                _iso_currency_code = value
                PropertyHasChanged("iso_currency_code")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded from C_CURRENCY.DESCRIPTION through the alias currency_name, which is the name the
    ''' loaders look up.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property currency_name As String
        Get
            Return _currency_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _currency_name IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_currency_name) Then changed = True
            End If
            If changed Then
                _currency_name = value
                PropertyHasChanged("currency_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each property name to its declared type. It holds the same thirteen keys as
    ''' _ToDictionary, and the initial capacity is set to that count.
    ''' </summary>
    Private Shared Function _Fields() As Generic.Dictionary(Of String, Type)
        Dim ret As New Generic.Dictionary(Of String, Type)(13)
        ret("countryno") = GetType(Nullable(Of System.Int32))
        ret("countryname") = GetType(String)
        ret("isocode2") = GetType(String)
        ret("isocode3") = GetType(String)
        ret("phonecode") = GetType(String)
        ret("uncode") = GetType(String)
        ret("currencyno") = GetType(Nullable(Of System.Int32))
        ret("decimalplaces") = GetType(Nullable(Of System.Int32))
        ret("decimalseparator") = GetType(String)
        ret("symbol_") = GetType(String)
        ret("thousandseperator") = GetType(String)
        ret("iso_currency_code") = GetType(String)
        ret("currency_name") = GetType(String)
        Return ret
    End Function
    ''' <summary>
    ''' Keys are matched exactly, and a missing key leaves its field as it was. DBNull.Value becomes
    ''' Nothing, and other values pass through VB implicit conversion. For example, a Long 44
    ''' becomes Integer 44 for countryno, but "x" for decimalplaces throws InvalidCastException
    ''' after earlier keys have already been written.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim val As Object = Nothing
        If dict.TryGetValue("countryno", val) Then
            If val Is System.DBNull.Value Then
                _countryno = Nothing
            Else
                _countryno = val
            End If
        End If
        If dict.TryGetValue("countryname", val) Then
            If val Is System.DBNull.Value Then
                _countryname = Nothing
            Else
                _countryname = val
            End If
        End If
        If dict.TryGetValue("isocode2", val) Then
            If val Is System.DBNull.Value Then
                _isocode2 = Nothing
            Else
                _isocode2 = val
            End If
        End If
        If dict.TryGetValue("isocode3", val) Then
            If val Is System.DBNull.Value Then
                _isocode3 = Nothing
            Else
                _isocode3 = val
            End If
        End If
        If dict.TryGetValue("phonecode", val) Then
            If val Is System.DBNull.Value Then
                _phonecode = Nothing
            Else
                _phonecode = val
            End If
        End If
        If dict.TryGetValue("uncode", val) Then
            If val Is System.DBNull.Value Then
                _uncode = Nothing
            Else
                _uncode = val
            End If
        End If
        ' A dictionary can supply currencyno without any other currency field. The remaining
        ' currency fields then keep whatever values they held before.
        If dict.TryGetValue("currencyno", val) Then
            If val Is System.DBNull.Value Then
                _currencyno = Nothing
            Else
                _currencyno = val
            End If
        End If
        If dict.TryGetValue("decimalplaces", val) Then
            If val Is System.DBNull.Value Then
                _decimalplaces = Nothing
            Else
                _decimalplaces = val
            End If
        End If
        If dict.TryGetValue("decimalseparator", val) Then
            If val Is System.DBNull.Value Then
                _decimalseparator = Nothing
            Else
                _decimalseparator = val
            End If
        End If
        If dict.TryGetValue("symbol_", val) Then
            If val Is System.DBNull.Value Then
                _symbol_ = Nothing
            Else
                _symbol_ = val
            End If
        End If
        If dict.TryGetValue("thousandseperator", val) Then
            If val Is System.DBNull.Value Then
                _thousandseperator = Nothing
            Else
                _thousandseperator = val
            End If
        End If
        If dict.TryGetValue("iso_currency_code", val) Then
            If val Is System.DBNull.Value Then
                _iso_currency_code = Nothing
            Else
                _iso_currency_code = val
            End If
        End If
        If dict.TryGetValue("currency_name", val) Then
            If val Is System.DBNull.Value Then
                _currency_name = Nothing
            Else
                _currency_name = val
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes Nothing for empty values rather than DBNull.Value. Passing the result back into
    ''' _FromDictionary restores identical field values.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Generic.Dictionary(Of String, Object)(13)
        dict("countryno") = _countryno
        dict("countryname") = _countryname
        dict("isocode2") = _isocode2
        dict("isocode3") = _isocode3
        dict("phonecode") = _phonecode
        dict("uncode") = _uncode
        dict("currencyno") = _currencyno
        dict("decimalplaces") = _decimalplaces
        dict("decimalseparator") = _decimalseparator
        dict("symbol_") = _symbol_
        dict("thousandseperator") = _thousandseperator
        dict("iso_currency_code") = _iso_currency_code
        dict("currency_name") = _currency_name
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column the map lacks is skipped, so its field
    ''' keeps its previous value. Each NULL column becomes Nothing before any typed getter is
    ''' called.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("countryno", i) Then
            If reader.IsDBNull(i) Then
                _countryno = Nothing
            Else
                _countryno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("countryname", i) Then
            If reader.IsDBNull(i) Then
                _countryname = Nothing
            Else
                _countryname = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("isocode2", i) Then
            If reader.IsDBNull(i) Then
                _isocode2 = Nothing
            Else
                _isocode2 = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("isocode3", i) Then
            If reader.IsDBNull(i) Then
                _isocode3 = Nothing
            Else
                _isocode3 = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("phonecode", i) Then
            If reader.IsDBNull(i) Then
                _phonecode = Nothing
            Else
                _phonecode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("uncode", i) Then
            If reader.IsDBNull(i) Then
                _uncode = Nothing
            Else
                _uncode = reader.GetString(i)
            End If
        End If
        ' GetInt32 expects the CURRENCYNO column to hold 32-bit integer data. A NULL caused by the
        ' LEFT JOIN is caught first by IsDBNull.
        If colidx.TryGetValue("currencyno", i) Then
            If reader.IsDBNull(i) Then
                _currencyno = Nothing
            Else
                _currencyno = reader.GetInt32(i)
            End If
        End If
        ' Read with GetInt32 under the same NULL check, so a country with no currency ends with
        ' decimalplaces set to Nothing, not 0.
        If colidx.TryGetValue("decimalplaces", i) Then
            If reader.IsDBNull(i) Then
                _decimalplaces = Nothing
            Else
                _decimalplaces = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("decimalseparator", i) Then
            If reader.IsDBNull(i) Then
                _decimalseparator = Nothing
            Else
                _decimalseparator = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("symbol_", i) Then
            If reader.IsDBNull(i) Then
                _symbol_ = Nothing
            Else
                _symbol_ = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("thousandseperator", i) Then
            If reader.IsDBNull(i) Then
                _thousandseperator = Nothing
            Else
                _thousandseperator = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("iso_currency_code", i) Then
            If reader.IsDBNull(i) Then
                _iso_currency_code = Nothing
            Else
                _iso_currency_code = reader.GetString(i)
            End If
        End If
        ' Looks up the alias currency_name, not DESCRIPTION. The SELECT must keep this alias for
        ' the field to load.
        If colidx.TryGetValue("currency_name", i) Then
            If reader.IsDBNull(i) Then
                _currency_name = Nothing
            Else
                _currency_name = reader.GetString(i)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The LEFT JOIN keeps every C_COUNTRY row. For example, a country with CURRENCYNO 7 and no
    ''' currency 7 still appears once, with all seven C_CURRENCY columns NULL.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            Return <sql><![CDATA[SELECT
  C_COUNTRY.COUNTRYNO,
  C_COUNTRY.COUNTRYNAME,
  C_COUNTRY.ISOCODE2,
  C_COUNTRY.ISOCODE3,
  C_COUNTRY.PHONECODE,
  C_COUNTRY.UNCODE,
  C_CURRENCY.CURRENCYNO,
  C_CURRENCY.DECIMALPLACES,
  C_CURRENCY.DECIMALSEPARATOR,
  C_CURRENCY.SYMBOL_,
  C_CURRENCY.THOUSANDSEPERATOR,
  C_CURRENCY.ISO_CURRENCY_CODE,
  C_CURRENCY.DESCRIPTION as currency_name
FROM
  C_COUNTRY
  LEFT JOIN C_CURRENCY ON C_COUNTRY.CURRENCYNO = C_CURRENCY.CURRENCYNO]]></sql>.Value
        End Get
    End Property
    ''' <summary>
    ''' Counts the rows of the exact Select_All query in a subquery, so the count follows the LEFT
    ''' JOIN row rules.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  C_COUNTRY.COUNTRYNO,
  C_COUNTRY.COUNTRYNAME,
  C_COUNTRY.ISOCODE2,
  C_COUNTRY.ISOCODE3,
  C_COUNTRY.PHONECODE,
  C_COUNTRY.UNCODE,
  C_CURRENCY.CURRENCYNO,
  C_CURRENCY.DECIMALPLACES,
  C_CURRENCY.DECIMALSEPARATOR,
  C_CURRENCY.SYMBOL_,
  C_CURRENCY.THOUSANDSEPERATOR,
  C_CURRENCY.ISO_CURRENCY_CODE,
  C_CURRENCY.DESCRIPTION as currency_name
FROM
  C_COUNTRY
  LEFT JOIN C_CURRENCY ON C_COUNTRY.CURRENCYNO = C_CURRENCY.CURRENCYNO)]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' These backing fields are assigned directly by both loaders. Only the property setters raise
    ''' change notifications.
    ''' </summary>
    Private _countryno As Nullable(Of System.Int32)
    Private _countryname As String
    Private _isocode2 As String
    Private _isocode3 As String
    Private _phonecode As String
    Private _uncode As String
    ''' <summary>
    ''' The currency-side fields start as Nothing and stay Nothing after a load whenever the join
    ''' found no currency row.
    ''' </summary>
    Private _currencyno As Nullable(Of System.Int32)
    Private _decimalplaces As Nullable(Of System.Int32)
    Private _decimalseparator As String
    Private _symbol_ As String
    Private _thousandseperator As String
    Private _iso_currency_code As String
    Private _currency_name As String
End Class
End Namespace
