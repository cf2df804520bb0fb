' Loads price contract detail rows joined with stock, unit price, stock group and VAT lookup data,
' and exposes each row as an object that raises change notifications. The query class turns on
' read-only fast mode, and its All helper builds a query, calls Run and returns the List. The row
' class supplies the select and count SQL. It can fill its backing fields from a data reader
' (through a column-name-to-index map) or from a dictionary, and it can write itself out to a
' dictionary using the same lower-case keys. Property setters call PropertyHasChanged only when
' the value really differs, while the three loading paths write backing fields directly and raise
' no notifications.
Imports System.Runtime.Serialization
Namespace Queries
    ''' <summary>
    ''' Query over customer_price_contract_detail rows; it adds no query parameters, so it carries
    ''' no filter values of its own.
    ''' </summary>
    Public Class customer_price_contract_detail_qry
        Inherits MelreDorQuery(Of customer_price_contract_detail)


        ''' <summary>
        ''' Every instance sets the inherited read-only fast mode flag before Run can be called,
        ''' which fits a row type that reports no table and no primary key.
        ''' </summary>
        Public Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            Me._readonly_fast_mode = True
        End Sub


        ''' <summary>
        ''' Each call builds a new query and runs it, so two calls give two independent lists loaded
        ''' from the database at the time of each call.
        ''' </summary>
        Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of customer_price_contract_detail)
            Dim cpcdq As New customer_price_contract_detail_qry(ddx)
            cpcdq.Run()

            Return cpcdq.List
        End Function


    End Class

    ''' <summary>
    ''' One row of the joined result: four integer keys from the detail table, decimals for prices,
    ''' discount and supplier list price, and descriptive strings pulled in by the joins.
    ''' </summary>
    Public Class customer_price_contract_detail
        Inherits DDBaseGeneric(Of melredor.Queries.customer_price_contract_detail)

        ''' <summary>
        ''' Integer keys are nullable, so a NULL column stays distinguishable from zero, for example
        ''' a detail row with no VATNO keeps vatno as Nothing.
        ''' </summary>
        Private _dbpricecontractdetailno As Nullable(Of Int32)
        Private _pricecontractno As Nullable(Of Int32)
        Private _unitno As Nullable(Of Int32)
        Private _stockno As Nullable(Of Int32)
        ''' <summary>
        ''' Decimal fields are not nullable, so a NULL price or discount from any loading path
        ''' becomes 0 and can no longer be told apart from a real zero.
        ''' </summary>
        Private _unitprice_exc As Decimal
        Private _vatno As Nullable(Of Int32)
        Private _unitprice_inc As Decimal
        Private _discount_perc As Decimal
        ''' <summary>
        ''' String fields come from left-joined tables; when no STMASTER row matches the detail's
        ''' STOCKNO, stcode and description1 load as Nothing.
        ''' </summary>
        Private _stcode As String
        Private _description1 As String
        Private _unit_name As String
        Private _stock_group As String
        Private _vat_description As String
        Private _supplistprice As Decimal


        ''' <summary>
        ''' Fixed constant that is kept out of serialized data by IgnoreDataMember.
        ''' </summary>
        <IgnoreDataMember>
        Public ReadOnly Property __qhash As String
            Get
                Return "a9a082636876bcd85644c08d63120a18157978be"
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing because the row comes from a multi-table join rather than a single
        ''' table.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The row has no primary key: the getter returns Nothing and the setter discards whatever
        ''' is assigned.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property

        ''' <summary>
        ''' No key column name is reported, matching the absent table and primary key above.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property


        <DataMember>
        Public Overridable Property dbpricecontractdetailno As Nullable(Of Int32)
            Get
                Return _dbpricecontractdetailno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                ' A change is detected for a nullable key as follows: stored 5, new Nothing gives
                ' changed; stored Nothing, new Nothing gives no event; stored Nothing, new 5 gives
                ' changed because 5 does not equal an empty value; stored 5, new 5 gives no event.
                If Not value.HasValue Then
                    If _dbpricecontractdetailno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_dbpricecontractdetailno) Then
                    changed = True
                End If
                If changed Then
                    _dbpricecontractdetailno = value
                    PropertyHasChanged("dbpricecontractdetailno")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pricecontractno As Nullable(Of Int32)
            Get
                Return _pricecontractno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _pricecontractno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_pricecontractno) Then
                    changed = True
                End If
                If changed Then
                    _pricecontractno = value
                    PropertyHasChanged("pricecontractno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The SQL joins this value to STOCK_UNIT_PRICE.PRICENO to fetch unit_name; changing it in
        ''' memory does not refresh unit_name.
        ''' </summary>
        <DataMember>
        Public Overridable Property unitno As Nullable(Of Int32)
            Get
                Return _unitno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _unitno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_unitno) Then
                    changed = True
                End If
                If changed Then
                    _unitno = value
                    PropertyHasChanged("unitno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The SQL joins this value to STMASTER to fetch stcode, description1, supplistprice and,
        ''' through GROUPNO, stock_group; those fields are not updated when this setter runs.
        ''' </summary>
        <DataMember>
        Public Overridable Property stockno As Nullable(Of Int32)
            Get
                Return _stockno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _stockno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stockno) Then
                    changed = True
                End If
                If changed Then
                    _stockno = value
                    PropertyHasChanged("stockno")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property unitprice_exc As Decimal
            Get
                Return _unitprice_exc
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                ' Decimal comparison is by value, so assigning 1.00 when 1.0 is stored counts as
                ' no change and the stored value keeps its old scale.
                If _unitprice_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _unitprice_exc = value
                    PropertyHasChanged("unitprice_exc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The SQL joins this value to C_VATTABLE to fetch vat_description; the description does
        ''' not follow changes made here.
        ''' </summary>
        <DataMember>
        Public Overridable Property vatno As Nullable(Of Int32)
            Get
                Return _vatno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _vatno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vatno) Then
                    changed = True
                End If
                If changed Then
                    _vatno = value
                    PropertyHasChanged("vatno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' No code here keeps this value in step with unitprice_exc; each price is set and loaded
        ''' independently.
        ''' </summary>
        <DataMember>
        Public Overridable Property unitprice_inc As Decimal
            Get
                Return _unitprice_inc
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _unitprice_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _unitprice_inc = value
                    PropertyHasChanged("unitprice_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same value-based change test as the other decimals, so 0 to 0.00 raises no notification.
        ''' </summary>
        <DataMember>
        Public Overridable Property discount_perc As Decimal
            Get
                Return _discount_perc
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _discount_perc <> value Then
                    changed = True
                End If
                If changed Then
                    _discount_perc = value
                    PropertyHasChanged("discount_perc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property stcode As String
            Get
                Return _stcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Strings are compared with String.Equals, which is ordinal and case-sensitive, so
                ' changing "abc" to "ABC" raises a notification.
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

        <DataMember>
        Public Overridable Property description1 As String
            Get
                Return _description1
            End Get
            Set(value As String)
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

        <DataMember>
        Public Overridable Property unit_name As String
            Get
                Return _unit_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _unit_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_unit_name) Then
                    changed = True
                End If
                If changed Then
                    _unit_name = value
                    PropertyHasChanged("unit_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Loaded from the STGROUPS.DISPLAY_TEXT column aliased as stock_group; it is reached only
        ''' through STMASTER, so it is Nothing whenever the stock row is missing.
        ''' </summary>
        <DataMember>
        Public Overridable Property stock_group As String
            Get
                Return _stock_group
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _stock_group IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stock_group) Then
                    changed = True
                End If
                If changed Then
                    _stock_group = value
                    PropertyHasChanged("stock_group")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Loaded from C_VATTABLE.DESCRIPTION aliased as VAT_DESCRIPTION.
        ''' </summary>
        <DataMember>
        Public Overridable Property vat_description As String
            Get
                Return _vat_description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _vat_description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vat_description) Then
                    changed = True
                End If
                If changed Then
                    _vat_description = value
                    PropertyHasChanged("vat_description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read from stmaster.supplistprice, the only decimal column here that comes from a joined
        ''' table rather than from the detail table itself.
        ''' </summary>
        <DataMember>
        Public Overridable Property supplistprice As Decimal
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
        ''' Maps each of the 14 column names to its CLR type. The capacity of 14 matches the entry
        ''' count, so this map must be edited together with the properties and the two dictionary
        ''' methods.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(14)

            fields("dbpricecontractdetailno") = GetType(Nullable(Of Int32))
            fields("pricecontractno") = GetType(Nullable(Of Int32))
            fields("unitno") = GetType(Nullable(Of Int32))
            fields("stockno") = GetType(Nullable(Of Int32))
            fields("unitprice_exc") = GetType(Decimal)
            fields("vatno") = GetType(Nullable(Of Int32))
            fields("unitprice_inc") = GetType(Decimal)
            fields("discount_perc") = GetType(Decimal)
            fields("stcode") = GetType(String)
            fields("description1") = GetType(String)
            fields("unit_name") = GetType(String)
            fields("stock_group") = GetType(String)
            fields("vat_description") = GetType(String)
            fields("supplistprice") = GetType(Decimal)

            Return fields
        End Function


        ''' <summary>
        ''' Writes backing fields directly, so no PropertyHasChanged calls are made. A key missing
        ''' from dict leaves its field untouched, and DBNull clears a nullable or string field or
        ''' zeroes a decimal.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            Dim val As Object = Nothing

            If dict.TryGetValue("dbpricecontractdetailno", val) Then
                If (val Is DBNull.Value) Then
                    Me._dbpricecontractdetailno = Nothing
                Else
                    ' CType from a boxed value to a nullable integer handles both a boxed Integer
                    ' and Nothing. Nothing arrives here when the dictionary came from
                    ' _ToDictionary and the key had no value.
                    Me._dbpricecontractdetailno = CType(val, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("pricecontractno", val) Then
                If (val Is DBNull.Value) Then
                    Me._pricecontractno = Nothing
                Else
                    Me._pricecontractno = CType(val, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("unitno", val) Then
                If (val Is DBNull.Value) Then
                    Me._unitno = Nothing
                Else
                    Me._unitno = CType(val, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("stockno", val) Then
                If (val Is DBNull.Value) Then
                    Me._stockno = Nothing
                Else
                    Me._stockno = CType(val, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("unitprice_exc", val) Then
                If (val Is DBNull.Value) Then
                    ' Assigning Nothing to a Decimal stores 0, so a DBNull price loads as 0.
                    Me._unitprice_exc = Nothing
                Else
                    ' CDec converts other numeric types as well, so a boxed Double 2.5 becomes
                    ' 2.5D.
                    Me._unitprice_exc = CDec(val)
                End If
            End If

            If dict.TryGetValue("vatno", val) Then
                If (val Is DBNull.Value) Then
                    Me._vatno = Nothing
                Else
                    Me._vatno = CType(val, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("unitprice_inc", val) Then
                If (val Is DBNull.Value) Then
                    Me._unitprice_inc = Nothing
                Else
                    Me._unitprice_inc = CDec(val)
                End If
            End If

            If dict.TryGetValue("discount_perc", val) Then
                If (val Is DBNull.Value) Then
                    Me._discount_perc = Nothing
                Else
                    Me._discount_perc = CDec(val)
                End If
            End If

            If dict.TryGetValue("stcode", val) Then
                If (val Is DBNull.Value) Then
                    Me._stcode = Nothing
                Else
                    ' CStr is applied only after the DBNull check, because converting DBNull
                    ' itself to a string would fail.
                    Me._stcode = CStr(val)
                End If
            End If

            If dict.TryGetValue("description1", val) Then
                If (val Is DBNull.Value) Then
                    Me._description1 = Nothing
                Else
                    Me._description1 = CStr(val)
                End If
            End If

            If dict.TryGetValue("unit_name", val) Then
                If (val Is DBNull.Value) Then
                    Me._unit_name = Nothing
                Else
                    Me._unit_name = CStr(val)
                End If
            End If

            If dict.TryGetValue("stock_group", val) Then
                If (val Is DBNull.Value) Then
                    Me._stock_group = Nothing
                Else
                    Me._stock_group = CStr(val)
                End If
            End If

            If dict.TryGetValue("vat_description", val) Then
                If (val Is DBNull.Value) Then
                    Me._vat_description = Nothing
                Else
                    Me._vat_description = CStr(val)
                End If
            End If

            If dict.TryGetValue("supplistprice", val) Then
                If (val Is DBNull.Value) Then
                    Me._supplistprice = Nothing
                Else
                    Me._supplistprice = CDec(val)
                End If
            End If

        End Sub


        ''' <summary>
        ''' Always emits all 14 keys, whatever their values. A nullable field with no value boxes to
        ''' Nothing rather than DBNull, and _FromDictionary turns that Nothing back into an empty
        ''' nullable, so a round trip through both methods restores the same field values.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(14)

            dict("dbpricecontractdetailno") = _dbpricecontractdetailno
            dict("pricecontractno") = _pricecontractno
            dict("unitno") = _unitno
            dict("stockno") = _stockno
            dict("unitprice_exc") = _unitprice_exc
            dict("vatno") = _vatno
            dict("unitprice_inc") = _unitprice_inc
            dict("discount_perc") = _discount_perc
            dict("stcode") = _stcode
            dict("description1") = _description1
            dict("unit_name") = _unit_name
            dict("stock_group") = _stock_group
            dict("vat_description") = _vat_description
            dict("supplistprice") = _supplistprice

            Return dict
        End Function


        ''' <summary>
        ''' colidx maps a column name to its ordinal in the reader and is supplied by the caller.
        ''' Names missing from the map are skipped and keep their current field values, so a reader
        ''' lacking, for example, supplistprice leaves that field at its default of 0.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' Assigning Nothing to an Integer sets it to 0; TryGetValue overwrites it before it is
            ' used.
            Dim idx As Integer = Nothing

            If (colidx.TryGetValue("dbpricecontractdetailno", idx)) Then
                If reader.IsDBNull(idx) Then
                    _dbpricecontractdetailno = Nothing
                Else
                    ' GetInt32 does not convert, so the database column must already read as a
                    ' 32-bit integer or the call fails.
                    _dbpricecontractdetailno = reader.GetInt32(idx)
                End If
            End If

            If (colidx.TryGetValue("pricecontractno", idx)) Then
                If reader.IsDBNull(idx) Then
                    _pricecontractno = Nothing
                Else
                    _pricecontractno = reader.GetInt32(idx)
                End If
            End If

            If (colidx.TryGetValue("unitno", idx)) Then
                If reader.IsDBNull(idx) Then
                    _unitno = Nothing
                Else
                    _unitno = reader.GetInt32(idx)
                End If
            End If

            If (colidx.TryGetValue("stockno", idx)) Then
                If reader.IsDBNull(idx) Then
                    _stockno = Nothing
                Else
                    _stockno = reader.GetInt32(idx)
                End If
            End If

            If (colidx.TryGetValue("unitprice_exc", idx)) Then
                If reader.IsDBNull(idx) Then
                    ' A NULL decimal column becomes 0, the same result as the dictionary path.
                    _unitprice_exc = Nothing
                Else
                    ' GetDecimal likewise expects a decimal column and performs no conversion from
                    ' other numeric types.
                    _unitprice_exc = reader.GetDecimal(idx)
                End If
            End If

            If (colidx.TryGetValue("vatno", idx)) Then
                If reader.IsDBNull(idx) Then
                    _vatno = Nothing
                Else
                    _vatno = reader.GetInt32(idx)
                End If
            End If

            If (colidx.TryGetValue("unitprice_inc", idx)) Then
                If reader.IsDBNull(idx) Then
                    _unitprice_inc = Nothing
                Else
                    _unitprice_inc = reader.GetDecimal(idx)
                End If
            End If

            If (colidx.TryGetValue("discount_perc", idx)) Then
                If reader.IsDBNull(idx) Then
                    _discount_perc = Nothing
                Else
                    _discount_perc = reader.GetDecimal(idx)
                End If
            End If

            If (colidx.TryGetValue("stcode", idx)) Then
                If reader.IsDBNull(idx) Then
                    _stcode = Nothing
                Else
                    ' A NULL string column is tested with IsDBNull first, because GetString cannot
                    ' read a NULL value.
                    _stcode = reader.GetString(idx)
                End If
            End If

            If (colidx.TryGetValue("description1", idx)) Then
                If reader.IsDBNull(idx) Then
                    _description1 = Nothing
                Else
                    _description1 = reader.GetString(idx)
                End If
            End If

            If (colidx.TryGetValue("unit_name", idx)) Then
                If reader.IsDBNull(idx) Then
                    _unit_name = Nothing
                Else
                    _unit_name = reader.GetString(idx)
                End If
            End If

            If (colidx.TryGetValue("stock_group", idx)) Then
                If reader.IsDBNull(idx) Then
                    _stock_group = Nothing
                Else
                    _stock_group = reader.GetString(idx)
                End If
            End If

            If (colidx.TryGetValue("vat_description", idx)) Then
                If reader.IsDBNull(idx) Then
                    _vat_description = Nothing
                Else
                    _vat_description = reader.GetString(idx)
                End If
            End If

            If (colidx.TryGetValue("supplistprice", idx)) Then
                If reader.IsDBNull(idx) Then
                    _supplistprice = Nothing
                Else
                    _supplistprice = reader.GetDecimal(idx)
                End If
            End If

        End Sub


        ''' <summary>
        ''' All joins are left joins, so every detail row appears even when a stock, unit, group or
        ''' VAT row is missing; a detail row appears once per matching joined row.
        ''' DB_PRICE_CONTRACT_DETAIL.* supplies the detail columns, and the aliases stock_group and
        ''' VAT_DESCRIPTION give the joined columns the names that the field loaders look up.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                Return <sql><![CDATA[select DB_PRICE_CONTRACT_DETAIL.*,stmaster.stcode,stmaster.description1,STOCK_UNIT_PRICE.UNIT_NAME,STGROUPS.DISPLAY_TEXT as stock_group,C_VATTABLE.DESCRIPTION as VAT_DESCRIPTION,stmaster.supplistprice from DB_PRICE_CONTRACT_DETAIL
left join STMASTER on (DB_PRICE_CONTRACT_DETAIL.STOCKNO = STMASTER.STOCKNO)
left join STOCK_UNIT_PRICE on (DB_PRICE_CONTRACT_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO)
left join STGROUPS on (STMASTER.GROUPNO = STGROUPS.GROUPNO)
left join C_VATTABLE on (DB_PRICE_CONTRACT_DETAIL.VATNO = C_VATTABLE.VATNO)]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Wraps exactly the same select as a derived table, so the count equals the number of rows
        ''' the select returns, including any duplicates from the joins; the two SQL texts must be
        ''' changed together.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                Return <sql><![CDATA[SELECT count(*) FROM (select DB_PRICE_CONTRACT_DETAIL.*,stmaster.stcode,stmaster.description1,STOCK_UNIT_PRICE.UNIT_NAME,STGROUPS.DISPLAY_TEXT as stock_group,C_VATTABLE.DESCRIPTION as VAT_DESCRIPTION,stmaster.supplistprice from DB_PRICE_CONTRACT_DETAIL
left join STMASTER on (DB_PRICE_CONTRACT_DETAIL.STOCKNO = STMASTER.STOCKNO)
left join STOCK_UNIT_PRICE on (DB_PRICE_CONTRACT_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO)
left join STGROUPS on (STMASTER.GROUPNO = STGROUPS.GROUPNO)
left join C_VATTABLE on (DB_PRICE_CONTRACT_DETAIL.VATNO = C_VATTABLE.VATNO))]]></sql>.Value
            End Get
        End Property


    End Class

End Namespace
