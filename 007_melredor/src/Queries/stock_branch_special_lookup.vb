' Holds one row of a lookup over branch specials, joining each special to its unit price, stock
' item and branch, and lets the row be loaded, edited and handed back. Rows come in from a data
' reader through _FromSQLReader, using the column positions in colidx, or from a name-to-value map
' through _FromDictionary. Both loaders write the backing fields directly, so loading a row never
' calls PropertyHasChanged. Edits go through the property setters, which call PropertyHasChanged
' only when the stored value really differs. _Fields and _ToDictionary use the same fifteen names,
' and the two SQL properties supply the row query and a count of exactly those rows.
Imports System.Collections.Generic
Imports System.Xml.Linq
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports melredor.Utils

Namespace Queries
Partial Public Class stock_branch_special_lookup : Inherits DDBaseGeneric(Of stock_branch_special_lookup)


    ''' <summary>
    ''' When True, the PropertyChanged handler in the other part of this class saves the row after
    ''' each edited property; it is a plain auto-property, so changing it calls no
    ''' PropertyHasChanged and it appears in neither _Fields nor the dictionaries.
    ''' </summary>
    Public Property AutoSave As Boolean = True
    ''' <summary>
    ''' Supplied by the caller and read only by the Markup and Margin calculations; it is not filled
    ''' from the query or the loaders, and changing it raises no notification, so Markup simply
    ''' reads differently afterwards.
    ''' </summary>
    Public Property CostPrice As Decimal

    ''' <summary>
    ''' Row pick flag: the query always returns 0 for it, and the change handler sets it to True
    ''' whenever an auto-saved edit happens.
    ''' </summary>
    Private _selected As Boolean

    ''' <summary>
    ''' Nullable fields can hold a database NULL as no value; the Decimal and Boolean fields below
    ''' cannot, so a NULL loaded into them becomes 0 or False.
    ''' </summary>
    Private _brspecialno As System.Nullable(Of Integer)
    Private _branchno As System.Nullable(Of Integer)
    Private _unitno As System.Nullable(Of Integer)
    Private _special_begin As System.Nullable(Of Date)
    Private _special_end As System.Nullable(Of Date)
    ''' <summary>
    ''' The two special prices; the change handler derives each one from the other, so an edit to
    ''' either is followed by a write to its partner.
    ''' </summary>
    Private _special_exc As Decimal
    Private _special_inc As Decimal
    Private _unit_name As String
    Private _stockno As System.Nullable(Of Integer)
    Private _stcode As String
    Private _description1 As String
    Private _vatnosales As System.Nullable(Of Integer)
    Private _branch_name As String
    ''' <summary>
    ''' Computed by the query from today's date against the two special dates, and recomputed
    ''' locally by the change handler after every edit other than to selected.
    ''' </summary>
    Private _special_active As Boolean


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Returns a constant; IgnoreDataMember keeps this and the other double-underscore members out
    ''' of the serialised data.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "24b23f43685634ce76f6e2fdb5e951d09d8ccf5e"
        End Get
    End Property
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
        End Get
    End Property
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' The getter always returns Nothing and the setter discards its value, so no key is kept on
    ''' this object; RowSaver identifies the row by brspecialno instead.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Same change check as the other setters, but the change handler returns at once for this
    ''' name, so toggling it never starts a save.
    ''' </summary>
    <DataMember>
    Public Overridable Property selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            Dim oldval As Boolean
            Dim haschanged As Boolean = False
            oldval = _selected
            If oldval <> value Then
                haschanged = True
            End If
            If haschanged Then
                _selected = value
                PropertyHasChanged("selected")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Used by RowSaver as the key in its WHERE clause, so a row without a value here matches
    ''' nothing when saved.
    ''' </summary>
    <DataMember>
    Public Overridable Property brspecialno() As System.Nullable(Of Integer)
        Get
            Return _brspecialno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim oldval As System.Nullable(Of Integer)
            Dim haschanged As Boolean = False
            oldval = _brspecialno
            ' Setting Nothing counts as a change only if a value was stored; Nothing over Nothing
            ' is skipped.
            If Not value.HasValue Then
                If oldval.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                ' Nullable Equals is False when one side is empty or the numbers differ: old
                ' Nothing and new 5 is a change, old 5 and new 5 is not.
                haschanged = True
            End If
            If haschanged Then
                _brspecialno = value
                ' Called only after the field is updated, so anything reacting to the notification
                ' reads the new value.
                PropertyHasChanged("brspecialno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Same nullable change check as brspecialno; not written back by RowSaver, so edits here stay
    ''' in memory only.
    ''' </summary>
    <DataMember>
    Public Overridable Property branchno() As System.Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim oldval As System.Nullable(Of Integer)
            Dim haschanged As Boolean = False
            oldval = _branchno
            If Not value.HasValue Then
                If oldval.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                haschanged = True
            End If
            If haschanged Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loaded from the special row and joined to STOCK_UNIT_PRICE.PRICENO; like branchno it is not
    ''' part of the saved columns.
    ''' </summary>
    <DataMember>
    Public Overridable Property unitno() As System.Nullable(Of Integer)
        Get
            Return _unitno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim oldval As System.Nullable(Of Integer)
            Dim haschanged As Boolean = False
            oldval = _unitno
            If Not value.HasValue Then
                If oldval.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                haschanged = True
            End If
            If haschanged Then
                _unitno = value
                PropertyHasChanged("unitno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Editing either date makes the change handler recompute special_active and, with AutoSave on,
    ''' send both dates back through RowSaver.
    ''' </summary>
    <DataMember>
    Public Overridable Property special_begin() As System.Nullable(Of Date)
        Get
            Return _special_begin
        End Get
        Set(value As System.Nullable(Of Date))
            Dim oldval As System.Nullable(Of Date)
            Dim haschanged As Boolean = False
            oldval = _special_begin
            If Not value.HasValue Then
                If oldval.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                haschanged = True
            End If
            If haschanged Then
                _special_begin = value
                PropertyHasChanged("special_begin")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Compared by Date value, so changing only the time of day still counts as a change and
    ''' triggers a save.
    ''' </summary>
    <DataMember>
    Public Overridable Property special_end() As System.Nullable(Of Date)
        Get
            Return _special_end
        End Get
        Set(value As System.Nullable(Of Date))
            Dim oldval As System.Nullable(Of Date)
            Dim haschanged As Boolean = False
            oldval = _special_end
            If Not value.HasValue Then
                If oldval.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                haschanged = True
            End If
            If haschanged Then
                _special_end = value
                PropertyHasChanged("special_end")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Plain Decimal comparison, so 10.5 and 10.50 are equal and a change of trailing zeros raises
    ''' no notification.
    ''' </summary>
    <DataMember>
    Public Overridable Property special_exc As Decimal
        Get
            Return _special_exc
        End Get
        Set(value As Decimal)
            Dim oldval As Decimal
            Dim haschanged As Boolean = False
            oldval = _special_exc
            If oldval <> value Then
                haschanged = True
            End If
            If haschanged Then
                _special_exc = value
                PropertyHasChanged("special_exc")
            End If
        End Set
    End Property


    ''' <summary>
    ''' A write here makes the change handler derive special_exc from it, just as a write to
    ''' special_exc derives this one, so one price edit can lead to a second notification for the
    ''' other price.
    ''' </summary>
    <DataMember>
    Public Overridable Property special_inc As Decimal
        Get
            Return _special_inc
        End Get
        Set(value As Decimal)
            Dim oldval As Decimal
            Dim haschanged As Boolean = False
            oldval = _special_inc
            If oldval <> value Then
                haschanged = True
            End If
            If haschanged Then
                _special_inc = value
                PropertyHasChanged("special_inc")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Comes from a left join, so it loads as Nothing when the special's unit number has no
    ''' STOCK_UNIT_PRICE row.
    ''' </summary>
    <DataMember>
    Public Overridable Property unit_name As String
        Get
            Return _unit_name
        End Get
        Set(value As String)
            Dim oldval As String
            Dim haschanged As Boolean = False
            oldval = _unit_name
            If value Is Nothing Then
                If oldval IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                ' String.Equals is ordinal and case-sensitive, so changing only the letter case
                ' counts as a change.
                haschanged = True
            End If
            If haschanged Then
                _unit_name = value
                PropertyHasChanged("unit_name")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Reached through the unit price row, so it is Nothing whenever that join finds no unit or no
    ''' stock item.
    ''' </summary>
    <DataMember>
    Public Overridable Property stockno() As System.Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim oldval As System.Nullable(Of Integer)
            Dim haschanged As Boolean = False
            oldval = _stockno
            If Not value.HasValue Then
                If oldval.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                haschanged = True
            End If
            If haschanged Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Same string change check as unit_name; filled from STMASTER through the unit price join.
    ''' </summary>
    <DataMember>
    Public Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set(value As String)
            Dim oldval As String
            Dim haschanged As Boolean = False
            oldval = _stcode
            If value Is Nothing Then
                If oldval IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                haschanged = True
            End If
            If haschanged Then
                _stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property


    <DataMember>
    Public Overridable Property description1 As String
        Get
            Return _description1
        End Get
        Set(value As String)
            Dim oldval As String
            Dim haschanged As Boolean = False
            oldval = _description1
            If value Is Nothing Then
                If oldval IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                haschanged = True
            End If
            If haschanged Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Passed to the pricing helpers when converting between the two prices, but changing it alone
    ''' recomputes neither price; only an edit to one of them does.
    ''' </summary>
    <DataMember>
    Public Overridable Property vatnosales() As System.Nullable(Of Integer)
        Get
            Return _vatnosales
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim oldval As System.Nullable(Of Integer)
            Dim haschanged As Boolean = False
            oldval = _vatnosales
            If Not value.HasValue Then
                If oldval.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                haschanged = True
            End If
            If haschanged Then
                _vatnosales = value
                PropertyHasChanged("vatnosales")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Filled from C_BRANCHES through branchno; Nothing when that branch row is missing.
    ''' </summary>
    <DataMember>
    Public Overridable Property branch_name As String
        Get
            Return _branch_name
        End Get
        Set(value As String)
            Dim oldval As String
            Dim haschanged As Boolean = False
            oldval = _branch_name
            If value Is Nothing Then
                If oldval IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(oldval) Then
                haschanged = True
            End If
            If haschanged Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Every write from the change handler passes through this check, so recomputing an unchanged
    ''' flag raises no further notification.
    ''' </summary>
    <DataMember>
    Public Overridable Property special_active As Boolean
        Get
            Return _special_active
        End Get
        Set(value As Boolean)
            Dim oldval As Boolean
            Dim haschanged As Boolean = False
            oldval = _special_active
            If oldval <> value Then
                haschanged = True
            End If
            If haschanged Then
                _special_active = value
                PropertyHasChanged("special_active")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Maps each column name to the .NET type of its property; the keys must match those used by
    ''' the dictionary and reader methods, and the capacity of 15 matches the entry count.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim dict As New Dictionary(Of String, System.Type)(15)
        dict("selected") = GetType(Boolean)
        dict("brspecialno") = GetType(System.Nullable(Of Integer))
        dict("branchno") = GetType(System.Nullable(Of Integer))
        dict("unitno") = GetType(System.Nullable(Of Integer))
        dict("special_begin") = GetType(System.Nullable(Of Date))
        dict("special_end") = GetType(System.Nullable(Of Date))
        dict("special_exc") = GetType(Decimal)
        dict("special_inc") = GetType(Decimal)
        dict("unit_name") = GetType(String)
        dict("stockno") = GetType(System.Nullable(Of Integer))
        dict("stcode") = GetType(String)
        dict("description1") = GetType(String)
        dict("vatnosales") = GetType(System.Nullable(Of Integer))
        dict("branch_name") = GetType(String)
        dict("special_active") = GetType(Boolean)
        Return dict
    End Function


    ''' <summary>
    ''' A key missing from dict leaves its field unchanged, so a partial map updates only the named
    ''' columns. DBNull clears a field: nullable fields become empty, Decimal fields 0 and Boolean
    ''' fields False. Fields are set directly, bypassing the setters, so no PropertyHasChanged runs
    ''' and the change handler cannot auto-save while loading.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim val As Object = Nothing
        If dict.TryGetValue("selected", val) Then
            ' DBNull is tested by reference before the cast, because casting DBNull to a value
            ' type would fail.
            If val Is DBNull.Value Then
                _selected = Nothing
            Else
                _selected = CType(val, Boolean)
            End If
        End If
        If dict.TryGetValue("brspecialno", val) Then
            If val Is DBNull.Value Then
                _brspecialno = Nothing
            Else
                ' A boxed Integer converts to a Nullable holding it; a plain Nothing, as opposed
                ' to DBNull, also gives no value.
                _brspecialno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("unitno", val) Then
            If val Is DBNull.Value Then
                _unitno = Nothing
            Else
                _unitno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("special_begin", val) Then
            If val Is DBNull.Value Then
                _special_begin = Nothing
            Else
                _special_begin = CType(val, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("special_end", val) Then
            If val Is DBNull.Value Then
                _special_end = Nothing
            Else
                _special_end = CType(val, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("special_exc", val) Then
            If val Is DBNull.Value Then
                ' Nothing for a Decimal is 0D, so a NULL price loads as zero and cannot be told
                ' apart from a real zero price.
                _special_exc = Nothing
            Else
                _special_exc = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("special_inc", val) Then
            If val Is DBNull.Value Then
                _special_inc = Nothing
            Else
                _special_inc = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("unit_name", val) Then
            If val Is DBNull.Value Then
                _unit_name = Nothing
            Else
                _unit_name = CType(val, String)
            End If
        End If
        If dict.TryGetValue("stockno", val) Then
            If val Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("stcode", val) Then
            If val Is DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = CType(val, String)
            End If
        End If
        If dict.TryGetValue("description1", val) Then
            If val Is DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = CType(val, String)
            End If
        End If
        If dict.TryGetValue("vatnosales", val) Then
            If val Is DBNull.Value Then
                _vatnosales = Nothing
            Else
                _vatnosales = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("branch_name", val) Then
            If val Is DBNull.Value Then
                _branch_name = Nothing
            Else
                _branch_name = CType(val, String)
            End If
        End If
        If dict.TryGetValue("special_active", val) Then
            If val Is DBNull.Value Then
                ' Nothing for a Boolean is False, the same as an inactive special.
                _special_active = Nothing
            Else
                _special_active = CType(val, Boolean)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns the fifteen field values under the same keys; an empty Nullable boxes to Nothing
    ''' rather than DBNull, and CostPrice and AutoSave are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(15)
        dict("selected") = _selected
        dict("brspecialno") = _brspecialno
        dict("branchno") = _branchno
        dict("unitno") = _unitno
        dict("special_begin") = _special_begin
        dict("special_end") = _special_end
        dict("special_exc") = _special_exc
        dict("special_inc") = _special_inc
        dict("unit_name") = _unit_name
        dict("stockno") = _stockno
        dict("stcode") = _stcode
        dict("description1") = _description1
        dict("vatnosales") = _vatnosales
        dict("branch_name") = _branch_name
        dict("special_active") = _special_active
        Return dict
    End Function


    ''' <summary>
    ''' colidx maps a column name to its reader ordinal; a name missing from it is skipped and
    ''' leaves the field as it was. Values are read with typed getters, so each column's provider
    ''' type has to be one its getter accepts. Like _FromDictionary, this sets fields directly and
    ''' raises no change notification.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

        Dim idx As Integer = 0
        If colidx.TryGetValue("selected", idx) Then
            If reader.IsDBNull(idx) Then
                ' NULL gives an explicit False; same result as the Nothing used for
                ' special_active.
                _selected = False
            Else
                _selected = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("brspecialno", idx) Then
            If reader.IsDBNull(idx) Then
                _brspecialno = Nothing
            Else
                ' The Integer from GetInt32 widens to the Nullable field; only the IsDBNull branch
                ' leaves it empty.
                _brspecialno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("unitno", idx) Then
            If reader.IsDBNull(idx) Then
                _unitno = Nothing
            Else
                _unitno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("special_begin", idx) Then
            If reader.IsDBNull(idx) Then
                _special_begin = Nothing
            Else
                _special_begin = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("special_end", idx) Then
            If reader.IsDBNull(idx) Then
                _special_end = Nothing
            Else
                _special_end = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("special_exc", idx) Then
            If reader.IsDBNull(idx) Then
                ' A NULL price becomes 0D, as in _FromDictionary.
                _special_exc = Nothing
            Else
                _special_exc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("special_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _special_inc = Nothing
            Else
                _special_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("unit_name", idx) Then
            If reader.IsDBNull(idx) Then
                _unit_name = Nothing
            Else
                ' Strings are kept as returned; a NULL from a left join becomes Nothing, not an
                ' empty string.
                _unit_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("stcode", idx) Then
            If reader.IsDBNull(idx) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("description1", idx) Then
            If reader.IsDBNull(idx) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("vatnosales", idx) Then
            If reader.IsDBNull(idx) Then
                _vatnosales = Nothing
            Else
                _vatnosales = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("branch_name", idx) Then
            If reader.IsDBNull(idx) Then
                _branch_name = Nothing
            Else
                _branch_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("special_active", idx) Then
            If reader.IsDBNull(idx) Then
                ' A NULL flag becomes False, so a special with a missing date reads as inactive.
                _special_active = Nothing
            Else
                _special_active = reader.GetBoolean(idx)
            End If
        End If
    End Sub

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Returns the row query with no filter; the left joins keep every special even when its unit
    ''' price, stock item or branch row is missing, and those columns then load as Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The XElement is only a holder for the multi-line literal; with no namespace its name
            ' is plain sql.
            Dim ns As XNamespace = ""
            Dim tag = New XElement(ns + "sql")
            ' SPECIAL_ACTIVE is 1 when today lies between begin and end, both ends inclusive:
            ' begin on day 1 and end on day 10 give 1 on day 10 and 0 on day 11. A NULL date makes
            ' the condition unknown, which iif treats as false, giving 0.
            tag.Add(New XCData("select
0 as selected,
stock_branch_special.BRSPECIALNO,
stock_branch_special.BRANCHNO,
stock_branch_special.UNITNO,
stock_branch_special.SPECIAL_BEGIN,
stock_branch_special.SPECIAL_END,
stock_branch_special.SPECIAL_EXC,
stock_branch_special.SPECIAL_INC,
STOCK_UNIT_PRICE.UNIT_NAME,
STMASTER.stockno,
STMASTER.STCODE,
STMASTER.DESCRIPTION1,
STMASTER.VATNOSALES,
C_BRANCHES.BRANCH_NAME,
iif(CURRENT_DATE >= stock_branch_special.SPECIAL_begin AND CURRENT_DATE <= stock_branch_special.SPECIAL_END,1,0) as SPECIAL_ACTIVE
FROM
stock_branch_special
left join STOCK_UNIT_PRICE on (stock_branch_special.UNITNO = STOCK_UNIT_PRICE.PRICENO)
left join STMASTER on (STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO)
left join C_BRANCHES on (stock_branch_special.BRANCHNO = C_BRANCHES.BRANCHNO)
"))
            ' Value returns the CDATA text unchanged, so the result is exactly the SQL above.
            Return tag.Value
        End Get
    End Property
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Wraps the same select as a derived table, so the count equals the number of rows
    ''' __SQL_Select_All returns; any change to one query text must be copied to the other.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Dim ns As XNamespace = ""
            Dim tag = New XElement(ns + "sql")
            tag.Add(New XCData("SELECT count(*) FROM (select
0 as selected,
stock_branch_special.BRSPECIALNO,
stock_branch_special.BRANCHNO,
stock_branch_special.UNITNO,
stock_branch_special.SPECIAL_BEGIN,
stock_branch_special.SPECIAL_END,
stock_branch_special.SPECIAL_EXC,
stock_branch_special.SPECIAL_INC,
STOCK_UNIT_PRICE.UNIT_NAME,
STMASTER.stockno,
STMASTER.STCODE,
STMASTER.DESCRIPTION1,
STMASTER.VATNOSALES,
C_BRANCHES.BRANCH_NAME,
iif(CURRENT_DATE >= stock_branch_special.SPECIAL_begin AND CURRENT_DATE <= stock_branch_special.SPECIAL_END,1,0) as SPECIAL_ACTIVE
FROM
stock_branch_special
left join STOCK_UNIT_PRICE on (stock_branch_special.UNITNO = STOCK_UNIT_PRICE.PRICENO)
left join STMASTER on (STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO)
left join C_BRANCHES on (stock_branch_special.BRANCHNO = C_BRANCHES.BRANCHNO)
)"))
            ' As in __SQL_Select_All, the CDATA node only carries the text and Value returns it as
            ' written.
            Return tag.Value
        End Get
    End Property
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

End Class
End Namespace
