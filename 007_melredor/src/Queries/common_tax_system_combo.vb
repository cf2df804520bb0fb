' Holds one tax system row together with the name of its country, and converts it between typed
' properties, a name-to-value dictionary and the current row of a data reader. Setters call
' PropertyHasChanged only on a real change, while the dictionary and reader loaders assign the
' backing fields directly without notifications. The select and count SQL share one query text,
' with the count wrapping it as a subquery. fixed is a plain Boolean rather than a nullable, so a
' database NULL loads as False.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Represents a joined query result rather than a table, so the interface members below report no
''' table and no key.
''' </summary>
Public Class common_tax_system_combo
    Inherits DDBaseGeneric(Of common_tax_system_combo)

#Region "DD_AutoScan Interface"
    ''' <summary>
    ''' Returns a fixed identifier string for this query shape, independent of the SQL text below.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "3fd8451bff9f7afc6f7801bf65c1eeaaf4fba393"
        End Get
    End Property

    ''' <summary>
    ''' No single backing table is named, since the row combines C_TAX_SYSTEM with C_COUNTRY.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Assignments are discarded by the empty setter, and the getter keeps returning Nothing.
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
    ''' An empty string, not Nothing, stands for the missing key column name.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

#End Region

#Region "DDBaseGeneric Fields"

    Private _taxsystemno As System.Nullable(Of Integer)
    <DataMember>
    Public Overridable Property taxsystemno As System.Nullable(Of Integer)
        Get
            Return _taxsystemno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' A null value is a change only if the field holds a number. Otherwise Equals compares
            ' against the boxed old value, so old Nothing to new 3 notifies, and 3 to 3 does not.
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _taxsystemno Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_taxsystemno) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _taxsystemno = value
                PropertyHasChanged("taxsystemno")
            End If
        End Set
    End Property

    Private _description As String
    <DataMember>
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _description Is Nothing) Then
                    _changed = True
                End If
            Else
                ' Comparison is ordinal and case-sensitive, so "Vat" to "VAT" counts as a change.
                If Not value.Equals(_description) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    Private _name_short As String
    <DataMember>
    Public Overridable Property name_short As String
        Get
            Return _name_short
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _name_short Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_name_short) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _name_short = value
                PropertyHasChanged("name_short")
            End If
        End Set
    End Property

    Private _name_long As String
    <DataMember>
    Public Overridable Property name_long As String
        Get
            Return _name_long
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _name_long Is Nothing) Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_name_long) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _name_long = value
                PropertyHasChanged("name_long")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comes straight from C_TAX_SYSTEM, so it can hold a number even when no country row matched
    ''' and countryname is Nothing.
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
    ''' Plain Boolean with no null state: a NULL from the database or from the dictionary is stored
    ''' as False, so an unset flag and a false flag cannot be told apart.
    ''' </summary>
    Private _fixed As Boolean
    <DataMember>
    Public Overridable Property fixed As Boolean
        Get
            Return _fixed
        End Get
        Set(value As Boolean)
            Dim _changed As Boolean = False
            ' Only inequality is checked, so setting False on a new object, whose field starts as
            ' False, raises no notification.
            If ((_fixed <> value)) Then
                _changed = True
            End If
            If _changed Then
                _fixed = value
                PropertyHasChanged("fixed")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing when COUNTRYNO is NULL or matches no C_COUNTRY row, because of the left join.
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
    ''' Seven entries, one per property. Names must match those used in the loaders and in
    ''' _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dir As New Dictionary(Of String, Type)(7)
        dir("taxsystemno") = GetType(System.Nullable(Of Integer))
        dir("description") = GetType(String)
        dir("name_short") = GetType(String)
        dir("name_long") = GetType(String)
        dir("countryno") = GetType(System.Nullable(Of Integer))
        dir("fixed") = GetType(Boolean)
        dir("countryname") = GetType(String)
        Return dir
    End Function

    ''' <summary>
    ''' Assigns only keys present in dict, directly to the backing fields, so no change
    ''' notifications are raised and absent keys keep the current values.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim _val As Object = Nothing
        If dict.TryGetValue("taxsystemno", _val) Then
            If _val Is DBNull.Value Then
                _taxsystemno = Nothing
            Else
                ' DirectCast accepts only a boxed Integer or Integer?. A boxed Long or the string
                ' "4" throws InvalidCastException.
                _taxsystemno = If(_val Is Nothing, CType(Nothing, System.Nullable(Of Integer)), DirectCast(_val, System.Nullable(Of Integer)))
            End If
        End If
        If dict.TryGetValue("description", _val) Then
            If _val Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("name_short", _val) Then
            If _val Is DBNull.Value Then
                _name_short = Nothing
            Else
                _name_short = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("name_long", _val) Then
            If _val Is DBNull.Value Then
                _name_long = Nothing
            Else
                _name_long = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("countryno", _val) Then
            If _val Is DBNull.Value Then
                _countryno = Nothing
            Else
                _countryno = If(_val Is Nothing, CType(Nothing, System.Nullable(Of Integer)), DirectCast(_val, System.Nullable(Of Integer)))
            End If
        End If
        If dict.TryGetValue("fixed", _val) Then
            If _val Is DBNull.Value Then
                ' DBNull cannot be held by a Boolean, so it falls back to False.
                _fixed = False
            Else
                ' CType converts, so the string "True" or any nonzero number gives True, while an
                ' unparsable string throws InvalidCastException.
                _fixed = CType(_val, Boolean)
            End If
        End If
        If dict.TryGetValue("countryname", _val) Then
            If _val Is DBNull.Value Then
                _countryname = Nothing
            Else
                _countryname = CType(_val, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always emits all seven keys, with unset nullable and string values stored as Nothing rather
    ''' than DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(7)
        dict("taxsystemno") = _taxsystemno
        dict("description") = _description
        dict("name_short") = _name_short
        dict("name_long") = _name_long
        dict("countryno") = _countryno
        ' fixed is always a boxed Boolean, never Nothing, unlike the other entries when they are
        ' unset.
        dict("fixed") = _fixed
        dict("countryname") = _countryname
        Return dict
    End Function

    ''' <summary>
    ''' Fills the fields from the reader's current row, using colidx for column ordinals. Names
    ''' missing from colidx leave their fields unchanged, and each column is tested with IsDBNull
    ''' before its typed getter is called.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("taxsystemno", i) Then
            If reader.IsDBNull(i) Then
                _taxsystemno = Nothing
            Else

                _taxsystemno = reader.GetInt32(i)

            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else

                _description = reader.GetString(i)

            End If
        End If
        If colidx.TryGetValue("name_short", i) Then
            If reader.IsDBNull(i) Then
                _name_short = Nothing
            Else

                _name_short = reader.GetString(i)

            End If
        End If
        If colidx.TryGetValue("name_long", i) Then
            If reader.IsDBNull(i) Then
                _name_long = Nothing
            Else

                _name_long = reader.GetString(i)

            End If
        End If
        If colidx.TryGetValue("countryno", i) Then
            If reader.IsDBNull(i) Then
                _countryno = Nothing
            Else

                _countryno = reader.GetInt32(i)

            End If
        End If
        If colidx.TryGetValue("fixed", i) Then
            If reader.IsDBNull(i) Then
                _fixed = False
            Else

                ' GetBoolean expects a boolean-typed column. A provider may throw
                ' InvalidCastException for a flag stored as a number.
                _fixed = reader.GetBoolean(i)

            End If
        End If
        If colidx.TryGetValue("countryname", i) Then
            If reader.IsDBNull(i) Then
                _countryname = Nothing
            Else

                _countryname = reader.GetString(i)

            End If
        End If
    End Sub
#End Region

''' <summary>
''' The left join keeps tax systems that have no country or an unmatched COUNTRYNO, returning
''' COUNTRYNAME as NULL for them.
''' </summary>
<IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            Return <sql><![CDATA[SELECT
  C_TAX_SYSTEM.TAXSYSTEMNO,
  C_TAX_SYSTEM.DESCRIPTION,
  C_TAX_SYSTEM.NAME_SHORT,
  C_TAX_SYSTEM.NAME_LONG,
  C_TAX_SYSTEM.COUNTRYNO,
  C_TAX_SYSTEM.FIXED,
  C_COUNTRY.COUNTRYNAME
FROM
  C_TAX_SYSTEM
  LEFT JOIN C_COUNTRY ON C_TAX_SYSTEM.COUNTRYNO = C_COUNTRY.COUNTRYNO]]></sql>.Value
        End Get
    End Property
    ''' <summary>
    ''' Counts the rows of the same select wrapped as a subquery, so it matches __SQL_Select_All
    ''' only while both texts stay identical.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  C_TAX_SYSTEM.TAXSYSTEMNO,
  C_TAX_SYSTEM.DESCRIPTION,
  C_TAX_SYSTEM.NAME_SHORT,
  C_TAX_SYSTEM.NAME_LONG,
  C_TAX_SYSTEM.COUNTRYNO,
  C_TAX_SYSTEM.FIXED,
  C_COUNTRY.COUNTRYNAME
FROM
  C_TAX_SYSTEM
  LEFT JOIN C_COUNTRY ON C_TAX_SYSTEM.COUNTRYNO = C_COUNTRY.COUNTRYNO)]]></sql>.Value
        End Get
    End Property


End Class
End Namespace
