' Holds one suburb row joined with its town, province and country, and moves that row between
' three forms: typed properties, a name-to-value dictionary and the current row of an open data
' reader. Each public setter calls PropertyHasChanged only when the stored value really differs.
' The dictionary and reader loaders write the backing fields directly, so filling an object this
' way raises no change notifications. The select and count SQL use the same query text, with the
' count wrapping it, so the count matches the rows the select returns.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Maps a joined query result rather than one table, which is why the interface members below
''' report no table name and no key.
''' </summary>
Public Class common_suburb
    Inherits DDBaseGeneric(Of common_suburb)

#Region "DD_AutoScan Interface"
    ''' <summary>
    ''' Returns a fixed identifier string for this query shape. It is not computed from the SQL at
    ''' run time, so editing the SQL text below does not change it.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "a24200245d861610efa8ef36fc0f2461dab2cb1f"
        End Get
    End Property

    ''' <summary>
    ''' Nothing marks the object as having no single backing table, since its columns come from four
    ''' joined tables.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The setter is empty, so any key assigned is discarded and the getter keeps returning
    ''' Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Set
        End Set
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string rather than Nothing for the key column name, unlike __table above.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

#End Region

#Region "DDBaseGeneric Fields"

    ''' <summary>
    ''' Nullable because the select can return NULL here. Like every backing field in this class, it
    ''' is written both by its setter and, without notification, by the three loaders below.
    ''' </summary>
    Private _suburbno As System.Nullable(Of Integer)
    <DataMember>
    Public Overridable Property suburbno As System.Nullable(Of Integer)
        Get
            Return _suburbno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' Change detection: a null value counts as a change only when the field holds a
            ' number. A non-null value is compared with Equals, which boxes the old value, so old
            ' Nothing and new 7 differ while old 7 and new 7 do not and raise nothing.
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _suburbno Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_suburbno) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _suburbno = value
                ' The assignment comes first, so the field already holds the new value when
                ' PropertyHasChanged runs.
                PropertyHasChanged("suburbno")
            End If
        End Set
    End Property

    Private _suburb As String
    <DataMember>
    Public Overridable Property suburb As String
        Get
            Return _suburb
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _suburb Is Nothing) Then
                    _changed = True
                End If
            Else
                ' String.Equals compares ordinally and case-sensitively, so changing only the
                ' case, such as "Oak" to "oak", counts as a change and raises a notification.
                If Not value.Equals(_suburb) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _suburb = value
                PropertyHasChanged("suburb")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled by the select from the suburb's own ZIPBOX, falling back to the town's ZIPPO when the
    ''' suburb has none.
    ''' </summary>
    Private _zipbox As String
    <DataMember>
    Public Overridable Property zipbox As String
        Get
            Return _zipbox
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _zipbox Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_zipbox) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _zipbox = value
                PropertyHasChanged("zipbox")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled from the suburb's ZIPSTREET, falling back to the town's ZIPSTREET when the suburb's
    ''' value is NULL.
    ''' </summary>
    Private _zipstreet As String
    <DataMember>
    Public Overridable Property zipstreet As String
        Get
            Return _zipstreet
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _zipstreet Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_zipstreet) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _zipstreet = value
                PropertyHasChanged("zipstreet")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comes from C_TOWN through a left join, so it is Nothing when the suburb has no matching town
    ''' row.
    ''' </summary>
    Private _town As String
    <DataMember>
    Public Overridable Property town As String
        Get
            Return _town
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _town Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_town) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _town = value
                PropertyHasChanged("town")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Taken from the town row, so it is Nothing whenever no town matched.
    ''' </summary>
    Private _provinceno As System.Nullable(Of Integer)
    <DataMember>
    Public Overridable Property provinceno As System.Nullable(Of Integer)
        Get
            Return _provinceno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _provinceno Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_provinceno) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _provinceno = value
                PropertyHasChanged("provinceno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from C_PROVINCE, not from the town, so it needs both the town join and the province
    ''' join to match; otherwise it is Nothing.
    ''' </summary>
    Private _countryno As System.Nullable(Of Integer)
    <DataMember>
    Public Overridable Property countryno As System.Nullable(Of Integer)
        Get
            Return _countryno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _countryno Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_countryno) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _countryno = value
                PropertyHasChanged("countryno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Taken from C_SUBURB itself, so it can hold a number even when the town lookup found no row
    ''' and town is Nothing.
    ''' </summary>
    Private _townno As System.Nullable(Of Integer)
    <DataMember>
    Public Overridable Property townno As System.Nullable(Of Integer)
        Get
            Return _townno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _townno Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_townno) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _townno = value
                PropertyHasChanged("townno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing when any of the three left joins along the suburb, town, province and country chain
    ''' fails to match.
    ''' </summary>
    Private _countryname As String
    <DataMember>
    Public Overridable Property countryname As String
        Get
            Return _countryname
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _countryname Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_countryname) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _countryname = value
                PropertyHasChanged("countryname")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comes from C_PROVINCE, so it is Nothing when either the town or the province join finds no
    ''' row.
    ''' </summary>
    Private _province As String
    <DataMember>
    Public Overridable Property province As String
        Get
            Return _province
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _province Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_province) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _province = value
                PropertyHasChanged("province")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lists each mapped name with its declared type, one entry per property, ten in all. The names
    ''' must stay identical to the keys used in the loaders and in _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dir As New Dictionary(Of String, Type)(10)
        dir("suburbno") = GetType(System.Nullable(Of Integer))
        dir("suburb") = GetType(String)
        dir("zipbox") = GetType(String)
        dir("zipstreet") = GetType(String)
        dir("town") = GetType(String)
        dir("provinceno") = GetType(System.Nullable(Of Integer))
        dir("countryno") = GetType(System.Nullable(Of Integer))
        dir("townno") = GetType(System.Nullable(Of Integer))
        dir("countryname") = GetType(String)
        dir("province") = GetType(String)
        Return dir
    End Function

    ''' <summary>
    ''' Copies values only for keys present in dict, straight into the backing fields, so
    ''' PropertyHasChanged is never called and absent keys leave their field as it was. Both
    ''' DBNull.Value and Nothing end up as Nothing.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim _val As Object = Nothing
        If dict.TryGetValue("suburbno", _val) Then
            If _val Is DBNull.Value Then
                _suburbno = Nothing
            Else
                ' DirectCast accepts only a boxed Integer or Integer? here. A boxed Long or a
                ' numeric string such as "12" throws InvalidCastException instead of being
                ' converted.
                _suburbno = If(_val Is Nothing, CType(Nothing, System.Nullable(Of Integer)), DirectCast(_val, System.Nullable(Of Integer)))
            End If
        End If
        If dict.TryGetValue("suburb", _val) Then
            If _val Is DBNull.Value Then
                _suburb = Nothing
            Else
                ' CType to String converts rather than requiring a string, so a boxed Integer 12
                ' is stored as "12".
                _suburb = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("zipbox", _val) Then
            If _val Is DBNull.Value Then
                _zipbox = Nothing
            Else
                _zipbox = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("zipstreet", _val) Then
            If _val Is DBNull.Value Then
                _zipstreet = Nothing
            Else
                _zipstreet = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("town", _val) Then
            If _val Is DBNull.Value Then
                _town = Nothing
            Else
                _town = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("provinceno", _val) Then
            If _val Is DBNull.Value Then
                _provinceno = Nothing
            Else
                _provinceno = If(_val Is Nothing, CType(Nothing, System.Nullable(Of Integer)), DirectCast(_val, System.Nullable(Of Integer)))
            End If
        End If
        If dict.TryGetValue("countryno", _val) Then
            If _val Is DBNull.Value Then
                _countryno = Nothing
            Else
                _countryno = If(_val Is Nothing, CType(Nothing, System.Nullable(Of Integer)), DirectCast(_val, System.Nullable(Of Integer)))
            End If
        End If
        If dict.TryGetValue("townno", _val) Then
            If _val Is DBNull.Value Then
                _townno = Nothing
            Else
                _townno = If(_val Is Nothing, CType(Nothing, System.Nullable(Of Integer)), DirectCast(_val, System.Nullable(Of Integer)))
            End If
        End If
        If dict.TryGetValue("countryname", _val) Then
            If _val Is DBNull.Value Then
                _countryname = Nothing
            Else
                _countryname = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("province", _val) Then
            If _val Is DBNull.Value Then
                _province = Nothing
            Else
                _province = CType(_val, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always emits all ten keys, storing missing values as Nothing rather than DBNull.Value.
    ''' Passing the result back to _FromDictionary restores the same field values, because that
    ''' method maps Nothing to Nothing for every field.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(10)
        ' A Nullable with no value boxes to Nothing, so a null suburbno appears as a Nothing
        ' entry.
        dict("suburbno") = _suburbno
        dict("suburb") = _suburb
        dict("zipbox") = _zipbox
        dict("zipstreet") = _zipstreet
        dict("town") = _town
        dict("provinceno") = _provinceno
        dict("countryno") = _countryno
        dict("townno") = _townno
        dict("countryname") = _countryname
        dict("province") = _province
        Return dict
    End Function

    ''' <summary>
    ''' Reads the reader's current row, using colidx to map each field name to a column ordinal.
    ''' Fields whose name is not in colidx keep their old values, and, like _FromDictionary, this
    ''' bypasses the setters. Each column is checked with IsDBNull first, because the typed getters
    ''' do not return NULL.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("suburbno", i) Then
            If reader.IsDBNull(i) Then
                _suburbno = Nothing
            Else

                ' GetInt32 expects the column to hold a 32-bit integer. With a column of another
                ' numeric type, the provider may throw InvalidCastException.
                _suburbno = reader.GetInt32(i)

            End If
        End If
        If colidx.TryGetValue("suburb", i) Then
            If reader.IsDBNull(i) Then
                _suburb = Nothing
            Else

                ' GetString expects a text column, and the value is stored exactly as returned.
                _suburb = reader.GetString(i)

            End If
        End If
        If colidx.TryGetValue("zipbox", i) Then
            If reader.IsDBNull(i) Then
                _zipbox = Nothing
            Else

                _zipbox = reader.GetString(i)

            End If
        End If
        If colidx.TryGetValue("zipstreet", i) Then
            If reader.IsDBNull(i) Then
                _zipstreet = Nothing
            Else

                _zipstreet = reader.GetString(i)

            End If
        End If
        If colidx.TryGetValue("town", i) Then
            If reader.IsDBNull(i) Then
                _town = Nothing
            Else

                _town = reader.GetString(i)

            End If
        End If
        If colidx.TryGetValue("provinceno", i) Then
            If reader.IsDBNull(i) Then
                _provinceno = Nothing
            Else

                _provinceno = reader.GetInt32(i)

            End If
        End If
        If colidx.TryGetValue("countryno", i) Then
            If reader.IsDBNull(i) Then
                _countryno = Nothing
            Else

                _countryno = reader.GetInt32(i)

            End If
        End If
        If colidx.TryGetValue("townno", i) Then
            If reader.IsDBNull(i) Then
                _townno = Nothing
            Else

                _townno = reader.GetInt32(i)

            End If
        End If
        If colidx.TryGetValue("countryname", i) Then
            If reader.IsDBNull(i) Then
                _countryname = Nothing
            Else

                _countryname = reader.GetString(i)

            End If
        End If
        If colidx.TryGetValue("province", i) Then
            If reader.IsDBNull(i) Then
                _province = Nothing
            Else

                _province = reader.GetString(i)

            End If
        End If
    End Sub
#End Region

''' <summary>
''' Left joins keep every suburb row even when its town, province or country is missing; those
''' columns then come back NULL and load as Nothing. COALESCE prefers the suburb's own postal values
''' over the town's: a suburb with ZIPBOX NULL in a town with ZIPPO '8000' yields zipbox '8000'.
''' </summary>
<IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            Return <sql><![CDATA[SELECT
  C_SUBURB.SUBURBNO,
  C_SUBURB.SUBURB,
  coalesce(C_SUBURB.ZIPBOX,C_TOWN.ZIPPO) as zipbox,
  coalesce(C_SUBURB.ZIPSTREET,C_TOWN.ZIPSTREET) as zipstreet,
  C_TOWN.TOWN,
  C_TOWN.PROVINCENO,
  C_PROVINCE.COUNTRYNO,
  C_SUBURB.TOWNNO,
  C_COUNTRY.COUNTRYNAME,
  C_PROVINCE.PROVINCE
FROM
  C_SUBURB
  LEFT JOIN C_TOWN ON C_SUBURB.TOWNNO = C_TOWN.TOWNNO
  LEFT JOIN C_PROVINCE ON C_TOWN.PROVINCENO = C_PROVINCE.PROVINCENO
  LEFT JOIN C_COUNTRY ON C_PROVINCE.COUNTRYNO = C_COUNTRY.COUNTRYNO]]></sql>.Value
        End Get
    End Property
    ''' <summary>
    ''' Wraps the same select text as a subquery and counts its rows, so it stays equal to the row
    ''' count of __SQL_Select_All only while both texts are kept identical.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  C_SUBURB.SUBURBNO,
  C_SUBURB.SUBURB,
  coalesce(C_SUBURB.ZIPBOX,C_TOWN.ZIPPO) as zipbox,
  coalesce(C_SUBURB.ZIPSTREET,C_TOWN.ZIPSTREET) as zipstreet,
  C_TOWN.TOWN,
  C_TOWN.PROVINCENO,
  C_PROVINCE.COUNTRYNO,
  C_SUBURB.TOWNNO,
  C_COUNTRY.COUNTRYNAME,
  C_PROVINCE.PROVINCE
FROM
  C_SUBURB
  LEFT JOIN C_TOWN ON C_SUBURB.TOWNNO = C_TOWN.TOWNNO
  LEFT JOIN C_PROVINCE ON C_TOWN.PROVINCENO = C_PROVINCE.PROVINCENO
  LEFT JOIN C_COUNTRY ON C_PROVINCE.COUNTRYNO = C_COUNTRY.COUNTRYNO)]]></sql>.Value
        End Get
    End Property


End Class
End Namespace
