' Maps rows of a Firebird query over stock items flagged BOM = 1 into objects, one object per item
' and bill of material pair. Each row carries stock, demand and in-process figures plus qcm, the
' floored number of units that the scarcest component allows. Data comes in through _FromSQLReader
' or _FromDictionary, both of which write the backing fields directly, and goes out through
' _ToDictionary; _Fields describes the same 21 columns with their types. The property setters are
' the only path that raises PropertyHasChanged, and they raise it only when the stored value
' actually differs. __SQL_Count_All embeds the full select text, so its count follows the same
' joins and filter.
Imports System.Text
Imports System.Xml.Serialization
Imports FirebirdSql.Data.FirebirdClient
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.Attributes
Imports melredor.DataAnnotations
Imports melredor.Tasks
Imports System.Linq

Namespace Queries
    ''' <summary>
    ''' One row of the BOM stock lookup: a stock item with BOM = 1, joined to one of its bills of
    ''' material, with stock and demand figures and the qcm count. It has no table or key of its
    ''' own. Rows are loaded from a reader or a dictionary and written back out to a dictionary.
    ''' </summary>
    Public Class stock_bom_stock_lookup
        Inherits DDBaseGeneric(Of stock_bom_stock_lookup)

        ''' <summary>
        ''' Backing fields are written directly by the loaders; only the property setters raise
        ''' change notifications.
        ''' </summary>
        Private _stockno As System.Nullable(Of Integer)
        ''' <summary>
        ''' _bom is loaded from STMASTER.BOM, and the query keeps only rows where that column is 1,
        ''' so a successful load from __SQL_Select_All gives True here.
        ''' </summary>
        Private _bom As Boolean
        Private _stcode As String
        Private _description1 As String
        ''' <summary>
        ''' _component_count comes from a subquery that counts component lines across every bill of
        ''' material of the stock item, not only the bill on this row. An item with two bills of 3
        ''' and 2 components shows 5 on both of its rows.
        ''' </summary>
        Private _component_count As Integer
        ''' <summary>
        ''' In query results _has_components is 1 exactly when that same count is above 0, so it
        ''' agrees with _component_count on every row the query returns.
        ''' </summary>
        Private _has_components As Boolean
        ''' <summary>
        ''' _bomno is null when the stock item has no bill of material, because the bill table is
        ''' left joined; such an item still yields one row.
        ''' </summary>
        Private _bomno As System.Nullable(Of Integer)
        ''' <summary>
        ''' In the query has_error is the constant 0 and error_msg a constant literal, so both
        ''' change only when they are set after loading.
        ''' </summary>
        Private _has_error As Boolean
        Private _error_msg As String
        ''' <summary>
        ''' _shortfall is copied straight from STMASTER.STOCK_SHORTAGE; the query does no arithmetic
        ''' on it.
        ''' </summary>
        Private _shortfall As Decimal
        ''' <summary>
        ''' In query results _qcm is never negative and is always whole, because the query floors
        ''' the bomqcm minimum and then takes the larger of that and 0.
        ''' </summary>
        Private _qcm As Decimal
        Private _recipeitem As Boolean
        Private _instock As Decimal
        Private _stock_available As Decimal
        Private _averagesales As Decimal
        Private _is_web As Boolean
        Private _confirmed_demand As Decimal
        ''' <summary>
        ''' _qty_inprocess is the sum of QUANTITY over ST_BOM_PRODUCTION_RUN rows for this bill with
        ''' IS_COMPLETE = 0. It is 0 when there are no such runs or the row has no bill.
        ''' </summary>
        Private _qty_inprocess As Decimal
        Private _isactive As Boolean
        Private _manufact_needed_conf_demand As Decimal
        Private _supplistprice As Decimal

        ''' <summary>
        ''' This is a plain auto-property. It raises no PropertyHasChanged, has no DataMember
        ''' attribute, and is absent from _Fields, both dictionary methods and _FromSQLReader. So it
        ''' is never filled from the query or carried through a dictionary, and stays 0 until set
        ''' directly.
        ''' </summary>
        Public Property QtyCanBeMade As Decimal

        ''' <summary>
        ''' Marked IgnoreDataMember like the other double-underscore members, so data-contract
        ''' serialization covers only the column properties.
        ''' </summary>
        <IgnoreDataMember> Public ReadOnly Property __qhash As String
            Get
                ' Fixed literal. It is not computed from the SQL text, so editing either query
                ' leaves it unchanged.
                Return "b71a79d38c3e3593f85e12b3ca3fc6f096c293ad"
            End Get
        End Property

        ''' <summary>
        ''' No single table backs this query, so the table name and primary key are Nothing and the
        ''' key column name is empty.
        ''' </summary>
        <IgnoreDataMember> Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Assignments are discarded; the getter always returns Nothing.
        ''' </summary>
        <IgnoreDataMember> Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property

        <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' stockno alone is not unique in query results: an item with several bills of material
        ''' appears once per bill, with a different bomno on each row.
        ''' </summary>
        <DataMember> Public Overridable Property stockno As System.Nullable(Of Integer)
            Get
                Return _stockno
            End Get
            Set(value As System.Nullable(Of Integer))
                ' Assigning null reports a change only when a value was held. Otherwise Equals
                ' compares against the boxed old value, which is Nothing when empty. So null to 5
                ' and 5 to 6 both count as changes, while 5 to 5 does not.
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _stockno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stockno) Then
                    changed = True
                End If
                ' Notification fires only on an actual change, so reassigning the current value
                ' does not report the record as changed.
                If changed Then
                    _stockno = value
                    PropertyHasChanged("stockno")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property bom As Boolean
            Get
                Return _bom
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                ' Only a flip of the stored value raises PropertyHasChanged.
                If _bom <> value Then
                    changed = True
                End If
                If changed Then
                    _bom = value
                    PropertyHasChanged("bom")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property stcode As String
            Get
                Return _stcode
            End Get
            Set(value As String)
                ' String Equals is ordinal and case-sensitive, so "abc" to "ABC" counts as a
                ' change. Null to null does not.
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _stcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stcode) Then
                    changed = True
                End If
                If changed Then
                    _stcode = value
                    PropertyHasChanged("stcode")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property description1 As String
            Get
                Return _description1
            End Get
            Set(value As String)
                ' Same null-aware, case-sensitive test as stcode. Null and an empty string count
                ' as different values, so switching between them raises a notification.
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _description1 IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_description1) Then
                    changed = True
                End If
                If changed Then
                    _description1 = value
                    PropertyHasChanged("description1")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property component_count As Integer
            Get
                Return _component_count
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                ' Only a different count raises PropertyHasChanged; assigning the same number is
                ' ignored.
                If _component_count <> value Then
                    changed = True
                End If
                If changed Then
                    _component_count = value
                    PropertyHasChanged("component_count")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property has_components As Boolean
            Get
                Return _has_components
            End Get
            Set(value As Boolean)
                ' Flags use the same flip test as bom. On a new object the field starts False, so
                ' assigning False raises nothing.
                Dim changed As Boolean = False
                If _has_components <> value Then
                    changed = True
                End If
                If changed Then
                    _has_components = value
                    PropertyHasChanged("has_components")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property bomno As System.Nullable(Of Integer)
            Get
                Return _bomno
            End Get
            Set(value As System.Nullable(Of Integer))
                ' Same test as stockno: clearing an already empty bomno is silent, and any
                ' different number is reported.
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _bomno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_bomno) Then
                    changed = True
                End If
                If changed Then
                    _bomno = value
                    PropertyHasChanged("bomno")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property has_error As Boolean
            Get
                Return _has_error
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _has_error <> value Then
                    changed = True
                End If
                If changed Then
                    _has_error = value
                    PropertyHasChanged("has_error")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property error_msg As String
            Get
                Return _error_msg
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _error_msg IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_error_msg) Then
                    changed = True
                End If
                If changed Then
                    _error_msg = value
                    PropertyHasChanged("error_msg")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property shortfall As Decimal
            Get
                Return _shortfall
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                ' Decimal equality ignores scale, so 1.0 and 1.00 are equal and assigning one over
                ' the other raises no notification.
                If _shortfall <> value Then
                    changed = True
                End If
                If changed Then
                    _shortfall = value
                    PropertyHasChanged("shortfall")
                End If
            End Set
        End Property

        ''' <summary>
        ''' In bomqcm, a component whose quantity_raw times the bill quantity is 0 scores 0. This
        ''' avoids dividing by zero and pulls the bill's qcm down to 0. A component with no STMASTER
        ''' row fails the flag test as null and falls to the stock branch with both coalesced
        ''' figures 0, so it also scores 0. Example of a negative result: INSTOCK 2 and
        ''' CONFIRMED_DEMAND 5 with quantities 1 give -3, which is clamped to 0.
        ''' </summary>
        <DataMember> Public Overridable Property qcm As Decimal
            Get
                Return _qcm
            End Get
            Set(value As Decimal)
                ' Setting qcm directly bypasses the floor and clamp that the query applies, so
                ' values such as -3 or 2.5 are stored as given.
                Dim changed As Boolean = False
                If _qcm <> value Then
                    changed = True
                End If
                If changed Then
                    _qcm = value
                    PropertyHasChanged("qcm")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property recipeitem As Boolean
            Get
                Return _recipeitem
            End Get
            Set(value As Boolean)
                ' The item's own recipeitem flag plays no part in its qcm. Only the flags of its
                ' components are tested inside bomqcm.
                Dim changed As Boolean = False
                If _recipeitem <> value Then
                    changed = True
                End If
                If changed Then
                    _recipeitem = value
                    PropertyHasChanged("recipeitem")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property instock As Decimal
            Get
                Return _instock
            End Get
            Set(value As Decimal)
                ' instock is this item's raw STMASTER.INSTOCK. bomqcm instead works from each
                ' component's INSTOCK less its CONFIRMED_DEMAND, not from this row's figures.
                Dim changed As Boolean = False
                If _instock <> value Then
                    changed = True
                End If
                If changed Then
                    _instock = value
                    PropertyHasChanged("instock")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property stock_available As Decimal
            Get
                Return _stock_available
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _stock_available <> value Then
                    changed = True
                End If
                If changed Then
                    _stock_available = value
                    PropertyHasChanged("stock_available")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property averagesales As Decimal
            Get
                Return _averagesales
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _averagesales <> value Then
                    changed = True
                End If
                If changed Then
                    _averagesales = value
                    PropertyHasChanged("averagesales")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property is_web As Boolean
            Get
                Return _is_web
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _is_web <> value Then
                    changed = True
                End If
                If changed Then
                    _is_web = value
                    PropertyHasChanged("is_web")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property confirmed_demand As Decimal
            Get
                Return _confirmed_demand
            End Get
            Set(value As Decimal)
                ' A null CONFIRMED_DEMAND loads as 0 here, the same value that bomqcm substitutes
                ' for components through coalesce.
                Dim changed As Boolean = False
                If _confirmed_demand <> value Then
                    changed = True
                End If
                If changed Then
                    _confirmed_demand = value
                    PropertyHasChanged("confirmed_demand")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property qty_inprocess As Decimal
            Get
                Return _qty_inprocess
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _qty_inprocess <> value Then
                    changed = True
                End If
                If changed Then
                    _qty_inprocess = value
                    PropertyHasChanged("qty_inprocess")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The query does not filter on ISACTIVE, so inactive BOM items still appear with this flag
        ''' False.
        ''' </summary>
        <DataMember> Public Overridable Property isactive As Boolean
            Get
                Return _isactive
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _isactive <> value Then
                    changed = True
                End If
                If changed Then
                    _isactive = value
                    PropertyHasChanged("isactive")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property manufact_needed_conf_demand As Decimal
            Get
                Return _manufact_needed_conf_demand
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _manufact_needed_conf_demand <> value Then
                    changed = True
                End If
                If changed Then
                    _manufact_needed_conf_demand = value
                    PropertyHasChanged("manufact_needed_conf_demand")
                End If
            End Set
        End Property

        <DataMember> Public Overridable Property supplistprice As Decimal
            Get
                Return _supplistprice
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _supplistprice <> value Then
                    changed = True
                End If
                If changed Then
                    _supplistprice = value
                    PropertyHasChanged("supplistprice")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A new dictionary is built on every call, so a caller may modify the result without
        ''' affecting any other caller.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Lists the 21 column names with the CLR type of each backing field. This list, both
            ' dictionary methods, _FromSQLReader and the SQL column list all have to name the same
            ' columns.
            Dim fields As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(21)
            ' Besides the two strings, the two Nullable(Of Integer) entries are the only columns
            ' that can hold null; every other value type falls back to False or 0.
            fields("stockno") = GetType(System.Nullable(Of Integer))
            fields("bom") = GetType(Boolean)
            fields("stcode") = GetType(String)
            fields("description1") = GetType(String)
            fields("component_count") = GetType(Integer)
            fields("has_components") = GetType(Boolean)
            fields("bomno") = GetType(System.Nullable(Of Integer))
            fields("has_error") = GetType(Boolean)
            fields("error_msg") = GetType(String)
            fields("shortfall") = GetType(Decimal)
            fields("qcm") = GetType(Decimal)
            fields("recipeitem") = GetType(Boolean)
            fields("instock") = GetType(Decimal)
            fields("stock_available") = GetType(Decimal)
            fields("averagesales") = GetType(Decimal)
            fields("is_web") = GetType(Boolean)
            fields("confirmed_demand") = GetType(Decimal)
            fields("qty_inprocess") = GetType(Decimal)
            fields("isactive") = GetType(Boolean)
            fields("manufact_needed_conf_demand") = GetType(Decimal)
            fields("supplistprice") = GetType(Decimal)
            Return fields
        End Function

        ''' <summary>
        ''' This writes the backing fields directly, so no PropertyHasChanged is raised while
        ''' loading. A key missing from dict leaves the current value as it was. DBNull.Value
        ''' becomes null for strings and nullable integers, and False or 0 for the other types.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' val is reused for every key. Each branch reads it only after a successful
            ' TryGetValue, so a value from one key never reaches another field.
            Dim val As Object = Nothing
            If dict.TryGetValue("stockno", val) Then
                ' The DBNull test has to come before conversion, since CBool, CInt and CDec throw
                ' InvalidCastException on DBNull.Value.
                If val Is DBNull.Value Then
                    ' New System.Nullable(Of Integer)() is the empty value, the same state a
                    ' freshly created object starts in.
                    Me._stockno = New System.Nullable(Of Integer)()
                Else
                    ' DirectCast only unboxes a boxed Integer or Nothing. A boxed Long or Short
                    ' here throws InvalidCastException instead of converting.
                    Me._stockno = DirectCast(val, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("bom", val) Then
                If val Is DBNull.Value Then
                    Me._bom = False
                Else
                    ' CBool, CInt and CDec convert numbers and parsable text. Text that does not
                    ' parse throws, and the fields set before that point keep their new values.
                    Me._bom = CBool(val)
                End If
            End If
            ' CStr turns a non-string value into text, so the number 12 loads as "12" and a
            ' Boolean loads as "True".
            If dict.TryGetValue("stcode", val) Then
                If val Is DBNull.Value Then
                    Me._stcode = Nothing
                Else
                    Me._stcode = CStr(val)
                End If
            End If
            If dict.TryGetValue("description1", val) Then
                If val Is DBNull.Value Then
                    Me._description1 = Nothing
                Else
                    Me._description1 = CStr(val)
                End If
            End If
            ' CInt rounds fractional input to the nearest even integer on ties, so 2.5 becomes 2
            ' and 3.5 becomes 4; numeric text such as "7" also converts.
            If dict.TryGetValue("component_count", val) Then
                If val Is DBNull.Value Then
                    Me._component_count = 0
                Else
                    Me._component_count = CInt(val)
                End If
            End If
            If dict.TryGetValue("has_components", val) Then
                If val Is DBNull.Value Then
                    Me._has_components = False
                Else
                    Me._has_components = CBool(val)
                End If
            End If
            ' bomno is unboxed with DirectCast in the same way as stockno, so the value must be a
            ' boxed Integer, Nothing or DBNull.Value.
            If dict.TryGetValue("bomno", val) Then
                If val Is DBNull.Value Then
                    Me._bomno = New System.Nullable(Of Integer)()
                Else
                    Me._bomno = DirectCast(val, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("has_error", val) Then
                If val Is DBNull.Value Then
                    Me._has_error = False
                Else
                    Me._has_error = CBool(val)
                End If
            End If
            If dict.TryGetValue("error_msg", val) Then
                If val Is DBNull.Value Then
                    Me._error_msg = Nothing
                Else
                    Me._error_msg = CStr(val)
                End If
            End If
            ' New Decimal() is 0, the default used for every Decimal column given DBNull.Value.
            If dict.TryGetValue("shortfall", val) Then
                If val Is DBNull.Value Then
                    Me._shortfall = New Decimal()
                Else
                    ' CDec accepts Double input, so 3.0R arrives as 3; text is parsed under the
                    ' current culture, so its decimal separator has to match that culture.
                    Me._shortfall = CDec(val)
                End If
            End If
            If dict.TryGetValue("qcm", val) Then
                If val Is DBNull.Value Then
                    Me._qcm = New Decimal()
                Else
                    Me._qcm = CDec(val)
                End If
            End If
            If dict.TryGetValue("recipeitem", val) Then
                If val Is DBNull.Value Then
                    Me._recipeitem = False
                Else
                    Me._recipeitem = CBool(val)
                End If
            End If
            If dict.TryGetValue("instock", val) Then
                If val Is DBNull.Value Then
                    Me._instock = New Decimal()
                Else
                    Me._instock = CDec(val)
                End If
            End If
            If dict.TryGetValue("stock_available", val) Then
                If val Is DBNull.Value Then
                    Me._stock_available = New Decimal()
                Else
                    Me._stock_available = CDec(val)
                End If
            End If
            If dict.TryGetValue("averagesales", val) Then
                If val Is DBNull.Value Then
                    Me._averagesales = New Decimal()
                Else
                    Me._averagesales = CDec(val)
                End If
            End If
            If dict.TryGetValue("is_web", val) Then
                If val Is DBNull.Value Then
                    Me._is_web = False
                Else
                    Me._is_web = CBool(val)
                End If
            End If
            If dict.TryGetValue("confirmed_demand", val) Then
                If val Is DBNull.Value Then
                    Me._confirmed_demand = New Decimal()
                Else
                    Me._confirmed_demand = CDec(val)
                End If
            End If
            If dict.TryGetValue("qty_inprocess", val) Then
                If val Is DBNull.Value Then
                    Me._qty_inprocess = New Decimal()
                Else
                    Me._qty_inprocess = CDec(val)
                End If
            End If
            If dict.TryGetValue("isactive", val) Then
                If val Is DBNull.Value Then
                    Me._isactive = False
                Else
                    Me._isactive = CBool(val)
                End If
            End If
            If dict.TryGetValue("manufact_needed_conf_demand", val) Then
                If val Is DBNull.Value Then
                    Me._manufact_needed_conf_demand = New Decimal()
                Else
                    Me._manufact_needed_conf_demand = CDec(val)
                End If
            End If
            If dict.TryGetValue("supplistprice", val) Then
                If val Is DBNull.Value Then
                    Me._supplistprice = New Decimal()
                Else
                    Me._supplistprice = CDec(val)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Empty values go out as Nothing, not DBNull.Value. A nullable integer without a value
        ''' boxes to Nothing, and with a value to a plain Integer. _FromDictionary accepts both
        ''' forms for stockno and bomno.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Capacity 21 matches the number of entries written below. Keep it in step when a
            ' column is added.
            Dim output As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(21)
            ' Value types are boxed on assignment, so later changes to this object do not alter
            ' the returned dictionary, and changes to the dictionary do not alter the object.
            output("stockno") = Me._stockno
            output("bom") = Me._bom
            output("stcode") = Me._stcode
            output("description1") = Me._description1
            output("component_count") = Me._component_count
            output("has_components") = Me._has_components
            output("bomno") = Me._bomno
            output("has_error") = Me._has_error
            output("error_msg") = Me._error_msg
            ' The Decimal and Boolean values written here are read back unchanged by CDec and
            ' CBool in _FromDictionary.
            output("shortfall") = Me._shortfall
            output("qcm") = Me._qcm
            output("recipeitem") = Me._recipeitem
            output("instock") = Me._instock
            output("stock_available") = Me._stock_available
            output("averagesales") = Me._averagesales
            output("is_web") = Me._is_web
            output("confirmed_demand") = Me._confirmed_demand
            output("qty_inprocess") = Me._qty_inprocess
            output("isactive") = Me._isactive
            output("manufact_needed_conf_demand") = Me._manufact_needed_conf_demand
            output("supplistprice") = Me._supplistprice
            Return output
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, and a name missing from it leaves that
        ''' field as it was. Like _FromDictionary, this fills backing fields and raises no change
        ''' notification.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
            ' idx is overwritten by each successful TryGetValue. Ordinals come only from colidx,
            ' so the order of columns in the reader does not matter.
            Dim idx As Integer = 0
            If colidx.TryGetValue("stockno", idx) Then
                ' Null is checked first because the typed getters cannot return null.
                If reader.IsDBNull(idx) Then
                    Me._stockno = New System.Nullable(Of Integer)()
                Else
                    ' Each non-null column is read with the typed getter shown (GetInt32,
                    ' GetBoolean, GetString or GetDecimal). Its database type therefore has to be
                    ' one the provider converts to that type.
                    Me._stockno = CType(reader.GetInt32(idx), System.Nullable(Of Integer))
                End If
            End If
            If colidx.TryGetValue("bom", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._bom = False
                Else
                    Me._bom = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("stcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._stcode = Nothing
                Else
                    Me._stcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("description1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._description1 = Nothing
                Else
                    Me._description1 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("component_count", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._component_count = 0
                Else
                    Me._component_count = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("has_components", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._has_components = False
                Else
                    Me._has_components = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("bomno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._bomno = New System.Nullable(Of Integer)()
                Else
                    ' bomno is null on rows for items without a bill of material, and IsDBNull
                    ' catches that before GetInt32 is called.
                    Me._bomno = CType(reader.GetInt32(idx), System.Nullable(Of Integer))
                End If
            End If
            If colidx.TryGetValue("has_error", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._has_error = False
                Else
                    ' has_error is 0 in every row of __SQL_Select_All, so rows from that query
                    ' load False here.
                    Me._has_error = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("error_msg", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._error_msg = Nothing
                Else
                    Me._error_msg = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("shortfall", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._shortfall = New Decimal()
                Else
                    Me._shortfall = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("qcm", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._qcm = New Decimal()
                Else
                    ' All rounding of the bomqcm ratio has already happened in SQL; this line
                    ' reads the final value with no further adjustment.
                    Me._qcm = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("recipeitem", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._recipeitem = False
                Else
                    Me._recipeitem = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("instock", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._instock = New Decimal()
                Else
                    Me._instock = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("stock_available", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._stock_available = New Decimal()
                Else
                    Me._stock_available = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("averagesales", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._averagesales = New Decimal()
                Else
                    Me._averagesales = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("is_web", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._is_web = False
                Else
                    Me._is_web = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("confirmed_demand", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._confirmed_demand = New Decimal()
                Else
                    Me._confirmed_demand = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("qty_inprocess", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._qty_inprocess = New Decimal()
                Else
                    ' qty_inprocess is coalesced to 0 in SQL, so for rows from __SQL_Select_All
                    ' the null branch above does not fire.
                    Me._qty_inprocess = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("isactive", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._isactive = False
                Else
                    Me._isactive = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("manufact_needed_conf_demand", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._manufact_needed_conf_demand = New Decimal()
                Else
                    Me._manufact_needed_conf_demand = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("supplistprice", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._supplistprice = New Decimal()
                Else
                    Me._supplistprice = reader.GetDecimal(idx)
                End If
            End If
        End Sub


        ''' <summary>
        ''' The result holds one row per bill of material of each stock item with BOM = 1, or a
        ''' single row with a null BOMNO when the item has no bill. qcm floors the bomqcm minimum
        ''' and clamps it at 0. An item without a bill gets 0, and so does a bill without
        ''' components, because the inner join leaves it out of bomqcm. Example: INSTOCK 10,
        ''' CONFIRMED_DEMAND 4, quantity_raw 2 and bill quantity 1 give 6 / 2 * 1 = 3. A second
        ''' component giving 1.5 makes the minimum 1.5, which floors to 1.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All() As String
            Get
                ' The bomqcm block keeps, per BOM, the smallest result across its components, so
                ' the scarcest component decides how many units can be made. Components flagged
                ' NSIITEM, SERVICEITEM or RECIPEITEM score 999 so they never lower that minimum. A
                ' BOM made only of such components therefore comes out as 999.
                Return <sql><![CDATA[with
bomqcm as (SELECT ST_BILL_OF_MATERIAL.BOMNO,
min(
    iif(stmaster.NSIITEM = 1 or stmaster.SERVICEITEM = 1 or stmaster.RECIPEITEM = 1,
    999,
    
        iif(
        (ST_BILL_OF_MATERIAL_COMPONENT.quantity_raw * ST_BILL_OF_MATERIAL.quantity = 0),
        0,
        cast( (coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0)) as double precision) / ST_BILL_OF_MATERIAL_COMPONENT.quantity_raw * ST_BILL_OF_MATERIAL.quantity)
    
    )
)
 
as QCM
   FROM ST_BILL_OF_MATERIAL 
   INNER JOIN ST_BILL_OF_MATERIAL_COMPONENT ON ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO
   left join stmaster on (ST_BILL_OF_MATERIAL_COMPONENT.STOCKNO = stmaster.STOCKNO)
   group by ST_BILL_OF_MATERIAL.BOMNO
    ),
InProcess as (
select bomno,sum(QUANTITY) as qty 
from ST_BOM_PRODUCTION_RUN
where IS_COMPLETE = 0  
group by bomno
)  

SELECT
  STMASTER.STOCKNO,
  STMASTER.BOM,
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,
  (SELECT Count(*) 
   FROM ST_BILL_OF_MATERIAL 
   INNER JOIN ST_BILL_OF_MATERIAL_COMPONENT ON ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO
   where ST_BILL_OF_MATERIAL.stockno = stmaster.stockno) as component_count,
  iif((SELECT Count(*) 
   FROM ST_BILL_OF_MATERIAL 
   INNER JOIN ST_BILL_OF_MATERIAL_COMPONENT ON ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO
   where ST_BILL_OF_MATERIAL.stockno = stmaster.stockno)>0,1,0) as has_components,
   ST_BILL_OF_MATERIAL.BOMNO,
   0 as has_error,
   '' as error_msg,
   stmaster.stock_shortage as shortfall,
   maxvalue(0,floor(coalesce(bomqcm.qcm,0))) as qcm,
   STMASTER.RECIPEITEM,
   stmaster.instock,
   STMASTER.STOCK_AVAILABLE,
   STMASTER.AVERAGESALES,
   STMASTER.IS_WEB,
   STMASTER.CONFIRMED_DEMAND,
   coalesce(InProcess.qty,0) as qty_inprocess,
   STMASTER.ISACTIVE,
   stmaster.manufact_needed_conf_demand,
   STMASTER.SUPPLISTPRICE 
FROM
  STMASTER 
left join ST_BILL_OF_MATERIAL on ST_BILL_OF_MATERIAL.STOCKNO = stmaster.stockno
left join bomqcm on bomqcm.bomno = ST_BILL_OF_MATERIAL.bomno
left join InProcess on InProcess.bomno = ST_BILL_OF_MATERIAL.bomno
WHERE
  STMASTER.BOM = 1     ]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' The select yields one row per stock item and bill pair, so this counts those rows rather
        ''' than distinct stock items; an item with three bills adds 3 to the count.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All() As String
            Get
                ' This wraps the same text as __SQL_Select_All as a derived table, so the count
                ' matches the rows that query returns. Any edit to one query has to be made to the
                ' other, or the count stops matching.
                Return <sql><![CDATA[SELECT count(*) FROM (with
bomqcm as (SELECT ST_BILL_OF_MATERIAL.BOMNO,
min(
    iif(stmaster.NSIITEM = 1 or stmaster.SERVICEITEM = 1 or stmaster.RECIPEITEM = 1,
    999,
    
        iif(
        (ST_BILL_OF_MATERIAL_COMPONENT.quantity_raw * ST_BILL_OF_MATERIAL.quantity = 0),
        0,
        cast( (coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0)) as double precision) / ST_BILL_OF_MATERIAL_COMPONENT.quantity_raw * ST_BILL_OF_MATERIAL.quantity)
    
    )
)
 
as QCM
   FROM ST_BILL_OF_MATERIAL 
   INNER JOIN ST_BILL_OF_MATERIAL_COMPONENT ON ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO
   left join stmaster on (ST_BILL_OF_MATERIAL_COMPONENT.STOCKNO = stmaster.STOCKNO)
   group by ST_BILL_OF_MATERIAL.BOMNO
    ),
InProcess as (
select bomno,sum(QUANTITY) as qty 
from ST_BOM_PRODUCTION_RUN
where IS_COMPLETE = 0  
group by bomno
)  

SELECT
  STMASTER.STOCKNO,
  STMASTER.BOM,
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,
  (SELECT Count(*) 
   FROM ST_BILL_OF_MATERIAL 
   INNER JOIN ST_BILL_OF_MATERIAL_COMPONENT ON ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO
   where ST_BILL_OF_MATERIAL.stockno = stmaster.stockno) as component_count,
  iif((SELECT Count(*) 
   FROM ST_BILL_OF_MATERIAL 
   INNER JOIN ST_BILL_OF_MATERIAL_COMPONENT ON ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO
   where ST_BILL_OF_MATERIAL.stockno = stmaster.stockno)>0,1,0) as has_components,
   ST_BILL_OF_MATERIAL.BOMNO,
   0 as has_error,
   '' as error_msg,
   stmaster.stock_shortage as shortfall,
   maxvalue(0,floor(coalesce(bomqcm.qcm,0))) as qcm,
   STMASTER.RECIPEITEM,
   stmaster.instock,
   STMASTER.STOCK_AVAILABLE,
   STMASTER.AVERAGESALES,
   STMASTER.IS_WEB,
   STMASTER.CONFIRMED_DEMAND,
   coalesce(InProcess.qty,0) as qty_inprocess,
   STMASTER.ISACTIVE,
   stmaster.manufact_needed_conf_demand,
   STMASTER.SUPPLISTPRICE 
FROM
  STMASTER 
left join ST_BILL_OF_MATERIAL on ST_BILL_OF_MATERIAL.STOCKNO = stmaster.stockno
left join bomqcm on bomqcm.bomno = ST_BILL_OF_MATERIAL.bomno
left join InProcess on InProcess.bomno = ST_BILL_OF_MATERIAL.bomno
WHERE
  STMASTER.BOM = 1     )]]></sql>.Value
            End Get
        End Property


    End Class

End Namespace
