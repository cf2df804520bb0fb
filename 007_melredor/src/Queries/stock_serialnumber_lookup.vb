' Holds one row of a query that joins serial-number records to stock master, invoice,
' goods-receiving, warehouse and credit-note data, and moves that row between a SQL reader, a
' name-keyed dictionary and change-tracked properties. __SQL_Select_All supplies the query text,
' and __SQL_Count_All wraps the same text in a count, so the two must be edited together.
' _FromSQLReader and _FromDictionary write the private fields directly and never call
' PropertyHasChanged. The public setters call it only when the new value really differs.
' _ToDictionary emits the same 32 keys that _FromDictionary reads and _Fields lists, so a row can
' be copied out to a dictionary and back without loss.
Imports System.Runtime.Serialization
Imports melredor.Entities
Namespace Queries
''' <summary>
''' Each instance is one result row. The type passes itself to DDBaseGeneric as the type argument,
''' and the overrides below report no table, no key and no key column, so the type is described only
''' by its query text and its field list.
''' </summary>
Public Class stock_serialnumber_lookup
    Inherits DDBaseGeneric(Of stock_serialnumber_lookup)

    ''' <summary>
    ''' _stcode, _description1, _instock and _is_consignment are filled from STMASTER. Because that
    ''' join is a LEFT OUTER join, a serial whose STOCKNO matches no stock row leaves the two
    ''' strings Nothing, _instock at 0 and _is_consignment False.
    ''' </summary>
    Private _stcode As String
    Private _description1 As String
    ''' <summary>
    ''' _serialno is read from ST_SERIAL_NUMBER itself, so it is filled even when the stock, invoice
    ''' or receiving joins find nothing.
    ''' </summary>
    Private _serialno As String
    ''' <summary>
    ''' The document-number fields are Nullable(Of Integer), so a NULL column is kept apart from a
    ''' stored 0. This holds only for the nullable fields, not for the Decimal and Boolean ones.
    ''' </summary>
    Private _invoiceno As Nullable(Of Integer)
    Private _creditnoteno As Nullable(Of Integer)
    Private _jobcardno As Nullable(Of Integer)
    Private _grvno As Nullable(Of Integer)
    Private _stockno As Nullable(Of Integer)
    Private _serialnumno As Nullable(Of Integer)
    Private _memo As String
    Private _rtsno As Nullable(Of Integer)
    Private _bom_prod_runno As Nullable(Of Integer)
    Private _bomno As Nullable(Of Integer)
    ''' <summary>
    ''' Not nullable, unlike the integer fields. A NULL INSTOCK from the reader and a DBNull
    ''' dictionary entry both end up as 0, so 0 here cannot be told apart from a missing stock row.
    ''' </summary>
    Private _instock As Decimal
    ''' <summary>
    ''' The query selects the literal 0 for this column, so it only takes another value when set
    ''' through its property or loaded from a dictionary.
    ''' </summary>
    Private _qtytoprint As Nullable(Of Integer)
    ''' <summary>
    ''' Comes from INV_INVOICE and holds no value when the serial's INVOICENO is NULL or matches no
    ''' invoice row.
    ''' </summary>
    Private _invoicedate As Nullable(Of Date)
    ''' <summary>
    ''' _supplier_invoice_date and _supplier_docno come from ST_GOODS_RECEIVING, joined on the
    ''' serial's GRVNO.
    ''' </summary>
    Private _supplier_invoice_date As Nullable(Of Date)
    Private _supplier_docno As String
    Private _is_consignment As Boolean
    ''' <summary>
    ''' Both price fields come from one ST_GOODS_RECEIVING_DETAIL line. The query picks it with a
    ''' subquery on the serial's GRVNO and STOCKNO, limited to one row with no ordering. When no
    ''' line matches, the prices load as 0 because the fields are Decimal.
    ''' </summary>
    Private _grn_unitprice_excl As Decimal
    Private _grn_unitprice_incl As Decimal
    Private _stadjno As Nullable(Of Integer)
    Private _salesorderno As Nullable(Of Integer)
    Private _expiry_date As Nullable(Of Date)
    Private _warehouseno As Nullable(Of Integer)
    Private _wh_transfer_orderno As Nullable(Of Integer)
    ''' <summary>
    ''' Taken from stock_warehouse.name, joined on the serial's WAREHOUSENO.
    ''' </summary>
    Private _wh_name As String
    ''' <summary>
    ''' The query always yields 0 for this column, so after a reader load the field starts out
    ''' False.
    ''' </summary>
    Private _selected As Boolean
    ''' <summary>
    ''' Computed inside the query by an iif over the invoice and credit-note columns, not stored in
    ''' any table column shown here.
    ''' </summary>
    Private _in_use As Boolean
    ''' <summary>
    ''' Comes from INV_CREDITNOTE, joined on the serial's creditnoteno, and is also the date the
    ''' in_use test compares with the invoice date.
    ''' </summary>
    Private _creditnotedate As Nullable(Of Date)
    Private _takeno As Nullable(Of Integer)
    Private _is_lost As Boolean

    ''' <summary>
    ''' IgnoreDataMember keeps this property out of data-contract serialization, as it does for the
    ''' other table and key overrides below.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            ' Returns one fixed constant for every instance, whatever the field values are.
            Return "176e569c05aecd0adfba2a86765ba23c5dee0a83"
        End Get
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            ' Returns Nothing, while the query behind this type joins seven tables.
            Return Nothing
        End Get
    End Property

    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            ' The getter always returns Nothing and the empty setter discards whatever is
            ' assigned, so reading __primarykey right after setting it still gives Nothing.
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Returns an empty string, whereas __table returns Nothing, so the two "no value"
            ' answers differ in form.
            Return ""
        End Get
    End Property


    <DataMember>
    Public Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set(value As String)
            ' The setter compares before writing, so assigning the value already held raises no
            ' change notification.
            Dim changed As Boolean = False
            ' Nothing is tested first because calling Equals on a Nothing value would throw. For
            ' example, Nothing over Nothing is no change, while Nothing over "A1" is a change.
            If value Is Nothing Then
                If _stcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stcode) Then
                changed = True
            End If
            If changed Then
                ' The field is written before PropertyHasChanged runs, so a read of stcode during
                ' that call already returns the new value.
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
            ' Uses the same Nothing-first comparison as stcode. The loaded value comes from
            ' STMASTER, so it is Nothing for a serial with no matching stock row.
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
    Public Overridable Property serialno As String
        Get
            Return _serialno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Same string pattern, but the value belongs to the serial row itself rather than to a
            ' joined table.
            If value Is Nothing Then
                If _serialno IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_serialno) Then
                changed = True
            End If
            If changed Then
                _serialno = value
                PropertyHasChanged("serialno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property invoiceno As Nullable(Of Integer)
        Get
            Return _invoiceno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' For Nullable(Of Integer), HasValue takes the place of the Nothing test. For example,
            ' clearing an already empty value is no change, while clearing 42 is a change.
            If Not value.HasValue Then
                If _invoiceno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_invoiceno) Then
                changed = True
            End If
            If changed Then
                _invoiceno = value
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property creditnoteno As Nullable(Of Integer)
        Get
            Return _creditnoteno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' creditnoteno also feeds the query's in_use test: when it is NULL, the serial counts
            ' as in use as soon as its invoice row exists.
            If Not value.HasValue Then
                If _creditnoteno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_creditnoteno) Then
                changed = True
            End If
            If changed Then
                _creditnoteno = value
                PropertyHasChanged("creditnoteno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property jobcardno As Nullable(Of Integer)
        Get
            Return _jobcardno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Same HasValue-first comparison. Setting jobcardno to 7 when it already holds 7
            ' leaves PropertyHasChanged uncalled.
            If Not value.HasValue Then
                If _jobcardno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_jobcardno) Then
                changed = True
            End If
            If changed Then
                _jobcardno = value
                PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property grvno As Nullable(Of Integer)
        Get
            Return _grvno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' grvno, together with stockno, picks the receiving rows that supply the supplier
            ' fields and the two GRN prices. Changing it here does not refresh those values, which
            ' only the query computes.
            If Not value.HasValue Then
                If _grvno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_grvno) Then
                changed = True
            End If
            If changed Then
                _grvno = value
                PropertyHasChanged("grvno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property stockno As Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' stockno is the join key to STMASTER. Changing it through this setter does not update
            ' stcode, description1, instock or is_consignment, which keep the values loaded with
            ' the row.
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
    Public Overridable Property serialnumno As Nullable(Of Integer)
        Get
            Return _serialnumno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Read from ST_SERIAL_NUMBER like serialno, but held as a nullable integer rather than
            ' a string.
            If Not value.HasValue Then
                If _serialnumno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_serialnumno) Then
                changed = True
            End If
            If changed Then
                _serialnumno = value
                PropertyHasChanged("serialnumno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property memo As String
        Get
            Return _memo
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Follows the string pattern: a memo of "x" replaced by "x " counts as a change,
            ' because Equals compares every character.
            If value Is Nothing Then
                If _memo IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_memo) Then
                changed = True
            End If
            If changed Then
                _memo = value
                PropertyHasChanged("memo")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property rtsno As Nullable(Of Integer)
        Get
            Return _rtsno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' A value of 0 is a real value here, distinct from no value. Setting 0 over an empty
            ' rtsno raises a change.
            If Not value.HasValue Then
                If _rtsno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_rtsno) Then
                changed = True
            End If
            If changed Then
                _rtsno = value
                PropertyHasChanged("rtsno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property bom_prod_runno As Nullable(Of Integer)
        Get
            Return _bom_prod_runno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Same nullable comparison. Assigning a Nullable with no value over an empty field
            ' passes both tests and raises nothing.
            If Not value.HasValue Then
                If _bom_prod_runno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_bom_prod_runno) Then
                changed = True
            End If
            If changed Then
                _bom_prod_runno = value
                PropertyHasChanged("bom_prod_runno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property bomno As Nullable(Of Integer)
        Get
            Return _bomno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Setting bomno from 3 to 4 reaches the ElseIf branch, where Equals returns False, so
            ' the new value is stored and announced.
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

    <DataMember>
    Public Overridable Property instock As Decimal
        Get
            Return _instock
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal is a value type, so there is no Nothing branch. <> compares numerically, so
            ' 5.0 over 5.00 counts as equal and raises nothing.
            If _instock <> value Then
                changed = True
            End If
            If changed Then
                _instock = value
                PropertyHasChanged("instock")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property qtytoprint As Nullable(Of Integer)
        Get
            Return _qtytoprint
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' After a reader load the query's literal 0 sits here as a real value, so setting 0
            ' again raises nothing, while setting 2 raises a change.
            If Not value.HasValue Then
                If _qtytoprint.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_qtytoprint) Then
                changed = True
            End If
            If changed Then
                _qtytoprint = value
                PropertyHasChanged("qtytoprint")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property invoicedate As Nullable(Of Date)
        Get
            Return _invoicedate
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            ' Nullable(Of Date) equality compares the full DateTime, including the time of day, so
            ' the same date with a different time counts as a change.
            If Not value.HasValue Then
                If _invoicedate.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_invoicedate) Then
                changed = True
            End If
            If changed Then
                _invoicedate = value
                PropertyHasChanged("invoicedate")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property supplier_invoice_date As Nullable(Of Date)
        Get
            Return _supplier_invoice_date
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            ' Same nullable date comparison. Changing grvno does not reload this value from
            ' ST_GOODS_RECEIVING.
            If Not value.HasValue Then
                If _supplier_invoice_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_supplier_invoice_date) Then
                changed = True
            End If
            If changed Then
                _supplier_invoice_date = value
                PropertyHasChanged("supplier_invoice_date")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property supplier_docno As String
        Get
            Return _supplier_docno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Same string pattern. The loaded value is Nothing when the serial has no GRVNO or no
            ' matching receiving row.
            If value Is Nothing Then
                If _supplier_docno IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_supplier_docno) Then
                changed = True
            End If
            If changed Then
                _supplier_docno = value
                PropertyHasChanged("supplier_docno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property is_consignment As Boolean
        Get
            Return _is_consignment
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Plain Boolean <> check. Because a missing stock row also loads as False, False here
            ' does not prove the item is stocked as non-consignment.
            If _is_consignment <> value Then
                changed = True
            End If
            If changed Then
                _is_consignment = value
                PropertyHasChanged("is_consignment")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property grn_unitprice_excl As Decimal
        Get
            Return _grn_unitprice_excl
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' The excl and incl prices are separate fields with no check tying them together, so
            ' setting one leaves the other as it was.
            If _grn_unitprice_excl <> value Then
                changed = True
            End If
            If changed Then
                _grn_unitprice_excl = value
                PropertyHasChanged("grn_unitprice_excl")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property grn_unitprice_incl As Decimal
        Get
            Return _grn_unitprice_incl
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Mirrors grn_unitprice_excl. Decimal <> compares numerically, so the scale of the
            ' assigned value does not trigger a change.
            If _grn_unitprice_incl <> value Then
                changed = True
            End If
            If changed Then
                _grn_unitprice_incl = value
                PropertyHasChanged("grn_unitprice_incl")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property stadjno As Nullable(Of Integer)
        Get
            Return _stadjno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Same nullable integer pattern, read from ST_SERIAL_NUMBER.STADJNO.
            If Not value.HasValue Then
                If _stadjno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stadjno) Then
                changed = True
            End If
            If changed Then
                _stadjno = value
                PropertyHasChanged("stadjno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property salesorderno As Nullable(Of Integer)
        Get
            Return _salesorderno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Same nullable integer pattern, read from ST_SERIAL_NUMBER.SALESORDERNO.
            If Not value.HasValue Then
                If _salesorderno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_salesorderno) Then
                changed = True
            End If
            If changed Then
                _salesorderno = value
                PropertyHasChanged("salesorderno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property expiry_date As Nullable(Of Date)
        Get
            Return _expiry_date
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            ' Like invoicedate, a different time on the same day counts as a change.
            If Not value.HasValue Then
                If _expiry_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_expiry_date) Then
                changed = True
            End If
            If changed Then
                _expiry_date = value
                PropertyHasChanged("expiry_date")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property warehouseno As Nullable(Of Integer)
        Get
            Return _warehouseno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' warehouseno drives the stock_warehouse join. Changing it here leaves wh_name as it
            ' was loaded.
            If Not value.HasValue Then
                If _warehouseno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_warehouseno) Then
                changed = True
            End If
            If changed Then
                _warehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property wh_transfer_orderno As Nullable(Of Integer)
        Get
            Return _wh_transfer_orderno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Same nullable integer pattern, read from ST_SERIAL_NUMBER.WH_TRANSFER_ORDERNO.
            If Not value.HasValue Then
                If _wh_transfer_orderno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_wh_transfer_orderno) Then
                changed = True
            End If
            If changed Then
                _wh_transfer_orderno = value
                PropertyHasChanged("wh_transfer_orderno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property wh_name As String
        Get
            Return _wh_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Holds the joined warehouse name. It is Nothing when WAREHOUSENO is NULL or matches
            ' no stock_warehouse row.
            If value Is Nothing Then
                If _wh_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_wh_name) Then
                changed = True
            End If
            If changed Then
                _wh_name = value
                PropertyHasChanged("wh_name")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Since the query always yields 0 here, only this setter or a dictionary load makes
            ' selected True. Flipping False to True raises a change.
            If _selected <> value Then
                changed = True
            End If
            If changed Then
                _selected = value
                PropertyHasChanged("selected")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property in_use As Boolean
        Get
            Return _in_use
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Setting in_use changes only this object. The value is not recomputed when invoiceno,
            ' creditnoteno or creditnotedate change.
            If _in_use <> value Then
                changed = True
            End If
            If changed Then
                _in_use = value
                PropertyHasChanged("in_use")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property creditnotedate As Nullable(Of Date)
        Get
            Return _creditnotedate
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            ' Same nullable date comparison. The loaded value is the INV_CREDITNOTE date used in
            ' the in_use test.
            If Not value.HasValue Then
                If _creditnotedate.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_creditnotedate) Then
                changed = True
            End If
            If changed Then
                _creditnotedate = value
                PropertyHasChanged("creditnotedate")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property takeno As Nullable(Of Integer)
        Get
            Return _takeno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Same nullable integer pattern, read from ST_SERIAL_NUMBER.TAKENO.
            If Not value.HasValue Then
                If _takeno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_takeno) Then
                changed = True
            End If
            If changed Then
                _takeno = value
                PropertyHasChanged("takeno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property is_lost As Boolean
        Get
            Return _is_lost
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Boolean <> check. A NULL IS_LOST loads as False, so False also covers the NULL case.
            If _is_lost <> value Then
                changed = True
            End If
            If changed Then
                _is_lost = value
                PropertyHasChanged("is_lost")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Returns a fresh name-to-type map on each call, so a caller may change it without affecting
    ''' later calls. Its keys match those read by _FromDictionary and _FromSQLReader, and its types
    ''' match the field declarations.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' A capacity of 32 equals the number of entries added below, so the dictionary does not
        ' grow while it is filled.
        Dim __fields As New Dictionary(Of String, Type)(32)
        __fields("stcode") = GetType(String)
        __fields("description1") = GetType(String)
        __fields("serialno") = GetType(String)
        __fields("invoiceno") = GetType(Nullable(Of Integer))
        __fields("creditnoteno") = GetType(Nullable(Of Integer))
        __fields("jobcardno") = GetType(Nullable(Of Integer))
        __fields("grvno") = GetType(Nullable(Of Integer))
        __fields("stockno") = GetType(Nullable(Of Integer))
        __fields("serialnumno") = GetType(Nullable(Of Integer))
        __fields("memo") = GetType(String)
        __fields("rtsno") = GetType(Nullable(Of Integer))
        __fields("bom_prod_runno") = GetType(Nullable(Of Integer))
        __fields("bomno") = GetType(Nullable(Of Integer))
        __fields("instock") = GetType(Decimal)
        __fields("qtytoprint") = GetType(Nullable(Of Integer))
        ' Dates and document numbers are listed as Nullable types, while instock, the prices and
        ' the flags are plain value types, matching which fields can hold no value.
        __fields("invoicedate") = GetType(Nullable(Of Date))
        __fields("supplier_invoice_date") = GetType(Nullable(Of Date))
        __fields("supplier_docno") = GetType(String)
        __fields("is_consignment") = GetType(Boolean)
        __fields("grn_unitprice_excl") = GetType(Decimal)
        __fields("grn_unitprice_incl") = GetType(Decimal)
        __fields("stadjno") = GetType(Nullable(Of Integer))
        __fields("salesorderno") = GetType(Nullable(Of Integer))
        __fields("expiry_date") = GetType(Nullable(Of Date))
        __fields("warehouseno") = GetType(Nullable(Of Integer))
        __fields("wh_transfer_orderno") = GetType(Nullable(Of Integer))
        __fields("wh_name") = GetType(String)
        __fields("selected") = GetType(Boolean)
        __fields("in_use") = GetType(Boolean)
        __fields("creditnotedate") = GetType(Nullable(Of Date))
        __fields("takeno") = GetType(Nullable(Of Integer))
        __fields("is_lost") = GetType(Boolean)

        Return __fields
    End Function


    ''' <summary>
    ''' Copies values from a name-keyed dictionary into the fields. A missing key leaves its field
    ''' as it was, so a partial dictionary updates only the columns it names. Fields are written
    ''' directly, so no change notification is raised.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' o is reused for every lookup. TryGetValue overwrites it each time, so no value carries
        ' over from one key to the next.
        Dim o As Object = Nothing


        If dict.TryGetValue("stcode", o) Then
            ' DBNull.Value marks a database NULL and maps to Nothing. A plain Nothing entry skips
            ' this branch and goes through CType, which also gives Nothing for a String.
            If o Is DBNull.Value Then
                Me._stcode = Nothing
            Else
                Me._stcode = CType(o, String)
            End If
        End If

        If dict.TryGetValue("description1", o) Then
            If o Is DBNull.Value Then
                Me._description1 = Nothing
            Else
                Me._description1 = CType(o, String)
            End If
        End If

        If dict.TryGetValue("serialno", o) Then
            If o Is DBNull.Value Then
                Me._serialno = Nothing
            Else
                Me._serialno = CType(o, String)
            End If
        End If

        If dict.TryGetValue("invoiceno", o) Then
            If o Is DBNull.Value Then
                Me._invoiceno = Nothing
            Else
                ' The Object is assigned without a cast, so the conversion to Nullable(Of Integer)
                ' happens at run time. A boxed Integer 12 gives 12, and a Nothing entry gives no
                ' value.
                Me._invoiceno = o
            End If
        End If

        If dict.TryGetValue("creditnoteno", o) Then
            If o Is DBNull.Value Then
                Me._creditnoteno = Nothing
            Else
                Me._creditnoteno = o
            End If
        End If

        If dict.TryGetValue("jobcardno", o) Then
            If o Is DBNull.Value Then
                Me._jobcardno = Nothing
            Else
                Me._jobcardno = o
            End If
        End If

        If dict.TryGetValue("grvno", o) Then
            If o Is DBNull.Value Then
                Me._grvno = Nothing
            Else
                Me._grvno = o
            End If
        End If

        If dict.TryGetValue("stockno", o) Then
            If o Is DBNull.Value Then
                Me._stockno = Nothing
            Else
                Me._stockno = o
            End If
        End If

        If dict.TryGetValue("serialnumno", o) Then
            If o Is DBNull.Value Then
                Me._serialnumno = Nothing
            Else
                Me._serialnumno = o
            End If
        End If

        If dict.TryGetValue("memo", o) Then
            If o Is DBNull.Value Then
                Me._memo = Nothing
            Else
                Me._memo = CType(o, String)
            End If
        End If

        If dict.TryGetValue("rtsno", o) Then
            If o Is DBNull.Value Then
                Me._rtsno = Nothing
            Else
                Me._rtsno = o
            End If
        End If

        If dict.TryGetValue("bom_prod_runno", o) Then
            If o Is DBNull.Value Then
                Me._bom_prod_runno = Nothing
            Else
                Me._bom_prod_runno = o
            End If
        End If

        If dict.TryGetValue("bomno", o) Then
            If o Is DBNull.Value Then
                Me._bomno = Nothing
            Else
                Me._bomno = o
            End If
        End If

        If dict.TryGetValue("instock", o) Then
            If o Is DBNull.Value Then
                ' Assigning Nothing to a Decimal stores 0, so a DBNull instock arrives as 0 rather
                ' than as an empty value.
                Me._instock = Nothing
            Else
                Me._instock = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("qtytoprint", o) Then
            If o Is DBNull.Value Then
                Me._qtytoprint = Nothing
            Else
                Me._qtytoprint = o
            End If
        End If

        If dict.TryGetValue("invoicedate", o) Then
            If o Is DBNull.Value Then
                Me._invoicedate = Nothing
            Else
                ' Dates use the same untyped assignment as the integer keys, so a boxed DateTime
                ' becomes a dated value.
                Me._invoicedate = o
            End If
        End If

        If dict.TryGetValue("supplier_invoice_date", o) Then
            If o Is DBNull.Value Then
                Me._supplier_invoice_date = Nothing
            Else
                Me._supplier_invoice_date = o
            End If
        End If

        If dict.TryGetValue("supplier_docno", o) Then
            If o Is DBNull.Value Then
                Me._supplier_docno = Nothing
            Else
                Me._supplier_docno = CType(o, String)
            End If
        End If

        If dict.TryGetValue("is_consignment", o) Then
            If o Is DBNull.Value Then
                ' For a Boolean, Nothing means False, so a DBNull is_consignment reads as False.
                Me._is_consignment = Nothing
            Else
                Me._is_consignment = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("grn_unitprice_excl", o) Then
            If o Is DBNull.Value Then
                Me._grn_unitprice_excl = Nothing
            Else
                ' Like instock, a DBNull price becomes 0, and CType converts any numeric Object to
                ' Decimal.
                Me._grn_unitprice_excl = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("grn_unitprice_incl", o) Then
            If o Is DBNull.Value Then
                Me._grn_unitprice_incl = Nothing
            Else
                Me._grn_unitprice_incl = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("stadjno", o) Then
            If o Is DBNull.Value Then
                Me._stadjno = Nothing
            Else
                Me._stadjno = o
            End If
        End If

        If dict.TryGetValue("salesorderno", o) Then
            If o Is DBNull.Value Then
                Me._salesorderno = Nothing
            Else
                Me._salesorderno = o
            End If
        End If

        If dict.TryGetValue("expiry_date", o) Then
            If o Is DBNull.Value Then
                Me._expiry_date = Nothing
            Else
                Me._expiry_date = o
            End If
        End If

        If dict.TryGetValue("warehouseno", o) Then
            If o Is DBNull.Value Then
                Me._warehouseno = Nothing
            Else
                Me._warehouseno = o
            End If
        End If

        If dict.TryGetValue("wh_transfer_orderno", o) Then
            If o Is DBNull.Value Then
                Me._wh_transfer_orderno = Nothing
            Else
                Me._wh_transfer_orderno = o
            End If
        End If

        If dict.TryGetValue("wh_name", o) Then
            If o Is DBNull.Value Then
                Me._wh_name = Nothing
            Else
                Me._wh_name = CType(o, String)
            End If
        End If

        If dict.TryGetValue("selected", o) Then
            If o Is DBNull.Value Then
                Me._selected = Nothing
            Else
                Me._selected = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("in_use", o) Then
            If o Is DBNull.Value Then
                Me._in_use = Nothing
            Else
                Me._in_use = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("creditnotedate", o) Then
            If o Is DBNull.Value Then
                Me._creditnotedate = Nothing
            Else
                Me._creditnotedate = o
            End If
        End If

        If dict.TryGetValue("takeno", o) Then
            If o Is DBNull.Value Then
                Me._takeno = Nothing
            Else
                Me._takeno = o
            End If
        End If

        ' Each key touches only its own field, so the order of these checks does not change the
        ' result.
        If dict.TryGetValue("is_lost", o) Then
            If o Is DBNull.Value Then
                Me._is_lost = Nothing
            Else
                Me._is_lost = CType(o, Boolean)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Writes all 32 fields under the same keys _FromDictionary reads, so every key is present even
    ''' when its value is empty.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity matches the 32 entries written below.
        Dim dict As New Dictionary(Of String, Object)(32)
        dict("stcode") = _stcode
        dict("description1") = _description1
        dict("serialno") = _serialno
        ' A Nullable without a value boxes to Nothing, not DBNull.Value, so empty numbers and
        ' dates come out as Nothing. _FromDictionary maps that back to no value.
        dict("invoiceno") = _invoiceno
        dict("creditnoteno") = _creditnoteno
        dict("jobcardno") = _jobcardno
        dict("grvno") = _grvno
        dict("stockno") = _stockno
        dict("serialnumno") = _serialnumno
        dict("memo") = _memo
        dict("rtsno") = _rtsno
        dict("bom_prod_runno") = _bom_prod_runno
        dict("bomno") = _bomno
        ' instock, the prices and the four Boolean fields always carry a value here, because their
        ' fields are not nullable.
        dict("instock") = _instock
        dict("qtytoprint") = _qtytoprint
        dict("invoicedate") = _invoicedate
        dict("supplier_invoice_date") = _supplier_invoice_date
        dict("supplier_docno") = _supplier_docno
        dict("is_consignment") = _is_consignment
        dict("grn_unitprice_excl") = _grn_unitprice_excl
        dict("grn_unitprice_incl") = _grn_unitprice_incl
        dict("stadjno") = _stadjno
        dict("salesorderno") = _salesorderno
        dict("expiry_date") = _expiry_date
        dict("warehouseno") = _warehouseno
        dict("wh_transfer_orderno") = _wh_transfer_orderno
        dict("wh_name") = _wh_name
        dict("selected") = _selected
        dict("in_use") = _in_use
        dict("creditnotedate") = _creditnotedate
        dict("takeno") = _takeno
        dict("is_lost") = _is_lost


        Return dict
    End Function

    ''' <summary>
    ''' Reads the reader's current row into the fields, using colidx to find each column's ordinal
    ''' by its lowercase name. Columns absent from colidx are skipped and keep their field values.
    ''' Like _FromDictionary, it writes fields directly without change notification.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' i is reused for every lookup, and it is used only when TryGetValue succeeds.
        Dim i As Integer = 0

        If colidx.TryGetValue("stcode", i) Then
            ' IsDBNull is checked before the typed getter, because GetString and the other typed
            ' getters do not yield Nothing for a NULL column.
            If reader.IsDBNull(i) Then
                Me._stcode = Nothing
            Else
                Me._stcode = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("description1", i) Then
            If reader.IsDBNull(i) Then
                Me._description1 = Nothing
            Else
                Me._description1 = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("serialno", i) Then
            If reader.IsDBNull(i) Then
                Me._serialno = Nothing
            Else
                Me._serialno = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("invoiceno", i) Then
            If reader.IsDBNull(i) Then
                Me._invoiceno = Nothing
            Else
                ' GetInt32 returns a plain Integer, which widens into the Nullable field as a
                ' value.
                Me._invoiceno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("creditnoteno", i) Then
            If reader.IsDBNull(i) Then
                Me._creditnoteno = Nothing
            Else
                Me._creditnoteno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("jobcardno", i) Then
            If reader.IsDBNull(i) Then
                Me._jobcardno = Nothing
            Else
                Me._jobcardno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("grvno", i) Then
            If reader.IsDBNull(i) Then
                Me._grvno = Nothing
            Else
                Me._grvno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                Me._stockno = Nothing
            Else
                Me._stockno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("serialnumno", i) Then
            If reader.IsDBNull(i) Then
                Me._serialnumno = Nothing
            Else
                Me._serialnumno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("memo", i) Then
            If reader.IsDBNull(i) Then
                Me._memo = Nothing
            Else
                Me._memo = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("rtsno", i) Then
            If reader.IsDBNull(i) Then
                Me._rtsno = Nothing
            Else
                Me._rtsno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("bom_prod_runno", i) Then
            If reader.IsDBNull(i) Then
                Me._bom_prod_runno = Nothing
            Else
                Me._bom_prod_runno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("bomno", i) Then
            If reader.IsDBNull(i) Then
                Me._bomno = Nothing
            Else
                Me._bomno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("instock", i) Then
            If reader.IsDBNull(i) Then
                ' As on the dictionary path, a NULL INSTOCK becomes 0.
                Me._instock = Nothing
            Else
                Me._instock = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("qtytoprint", i) Then
            If reader.IsDBNull(i) Then
                Me._qtytoprint = Nothing
            Else
                ' The query's literal 0 arrives here, so after a reader load qtytoprint holds 0 as
                ' a value, not as an empty field.
                Me._qtytoprint = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("invoicedate", i) Then
            If reader.IsDBNull(i) Then
                Me._invoicedate = Nothing
            Else
                ' GetDateTime feeds the nullable date field directly.
                Me._invoicedate = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("supplier_invoice_date", i) Then
            If reader.IsDBNull(i) Then
                Me._supplier_invoice_date = Nothing
            Else
                Me._supplier_invoice_date = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("supplier_docno", i) Then
            If reader.IsDBNull(i) Then
                Me._supplier_docno = Nothing
            Else
                Me._supplier_docno = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("is_consignment", i) Then
            If reader.IsDBNull(i) Then
                ' A NULL flag becomes False, the default Boolean value.
                Me._is_consignment = Nothing
            Else
                Me._is_consignment = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("grn_unitprice_excl", i) Then
            If reader.IsDBNull(i) Then
                Me._grn_unitprice_excl = Nothing
            Else
                ' A NULL price, as happens when no receiving detail line matched, becomes 0.
                Me._grn_unitprice_excl = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("grn_unitprice_incl", i) Then
            If reader.IsDBNull(i) Then
                Me._grn_unitprice_incl = Nothing
            Else
                Me._grn_unitprice_incl = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("stadjno", i) Then
            If reader.IsDBNull(i) Then
                Me._stadjno = Nothing
            Else
                Me._stadjno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("salesorderno", i) Then
            If reader.IsDBNull(i) Then
                Me._salesorderno = Nothing
            Else
                Me._salesorderno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("expiry_date", i) Then
            If reader.IsDBNull(i) Then
                Me._expiry_date = Nothing
            Else
                Me._expiry_date = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("warehouseno", i) Then
            If reader.IsDBNull(i) Then
                Me._warehouseno = Nothing
            Else
                Me._warehouseno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("wh_transfer_orderno", i) Then
            If reader.IsDBNull(i) Then
                Me._wh_transfer_orderno = Nothing
            Else
                Me._wh_transfer_orderno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("wh_name", i) Then
            If reader.IsDBNull(i) Then
                Me._wh_name = Nothing
            Else
                Me._wh_name = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("selected", i) Then
            If reader.IsDBNull(i) Then
                Me._selected = Nothing
            Else
                ' Reads the query's literal 0 for selected as a Boolean.
                Me._selected = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("in_use", i) Then
            If reader.IsDBNull(i) Then
                Me._in_use = Nothing
            Else
                ' Reads the 1 or 0 produced by the query's iif as a Boolean.
                Me._in_use = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("creditnotedate", i) Then
            If reader.IsDBNull(i) Then
                Me._creditnotedate = Nothing
            Else
                Me._creditnotedate = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("takeno", i) Then
            If reader.IsDBNull(i) Then
                Me._takeno = Nothing
            Else
                Me._takeno = (reader.GetInt32(i))
            End If
        End If

        If colidx.TryGetValue("is_lost", i) Then
            If reader.IsDBNull(i) Then
                Me._is_lost = Nothing
            Else
                ' is_lost is the last column read. Any column added to the query needs a matching
                ' block here, in _FromDictionary, _ToDictionary and _Fields.
                Me._is_lost = reader.GetBoolean(i)
            End If
        End If


    End Sub


    ''' <summary>
    ''' The XML literal with CDATA keeps the multi-line SQL verbatim, and .Value returns its text,
    ''' so the query's quotes, &lt; and &gt; need no escaping. The receiving-detail join uses a
    ''' subquery limited to one row, so each serial row meets at most one detail line.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' Every join is a LEFT join from ST_SERIAL_NUMBER, so each serial row appears even
            ' with no stock, invoice, receiving, warehouse or credit note, and the missing columns
            ' come back NULL. in_use is 1 only when the invoice row exists and either no credit
            ' note is linked or the credit note is dated after the invoice. For example, invoice
            ' on the 10th and credit note on the 15th gives 1, while a credit note on the 5th
            ' gives 0.
            Return <sql><![CDATA[SELECT
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,
  ST_SERIAL_NUMBER.SERIALNO,
  ST_SERIAL_NUMBER.INVOICENO,
  ST_SERIAL_NUMBER.CREDITNOTENO,
  ST_SERIAL_NUMBER.JOBCARDNO,
  ST_SERIAL_NUMBER.GRVNO,
  ST_SERIAL_NUMBER.STOCKNO,
  ST_SERIAL_NUMBER.SERIALNUMNO,
  ST_SERIAL_NUMBER.MEMO,
  ST_SERIAL_NUMBER.RTSNO,
  ST_SERIAL_NUMBER.BOM_PROD_RUNNO,
  ST_SERIAL_NUMBER.BOMNO,  
  STMASTER.INSTOCK,
  0 as qtytoprint,
  INV_INVOICE.INVOICEDATE,
  ST_GOODS_RECEIVING.SUPPLIER_INVOICE_DATE,
  ST_GOODS_RECEIVING.SUPPLIER_DOCNO,
  STMASTER.IS_CONSIGNMENT,
  ST_GOODS_RECEIVING_DETAIL.UNIT_PRICE_EXC as grn_unitprice_excl,
  ST_GOODS_RECEIVING_DETAIL.UNIT_PRICE_INC as grn_unitprice_incl,
  ST_SERIAL_NUMBER.STADJNO,
  ST_SERIAL_NUMBER.SALESORDERNO,
  ST_SERIAL_NUMBER.EXPIRY_DATE,
  ST_SERIAL_NUMBER.WAREHOUSENO,
  ST_SERIAL_NUMBER.WH_TRANSFER_ORDERNO,
  stock_warehouse.name as wh_name,
  0 as selected,
  iif(
  INV_INVOICE.INVOICENO is not null and 
  (ST_SERIAL_NUMBER.creditnoteno is null OR (ST_SERIAL_NUMBER.creditnoteno is not null AND INV_CREDITNOTE.creditnotedate > INV_INVOICE.INVOICEDATE) )
  ,1,0) as in_use,
  INV_CREDITNOTE.creditnotedate,
  ST_SERIAL_NUMBER.TAKENO,
  ST_SERIAL_NUMBER.IS_LOST    
FROM
  ST_SERIAL_NUMBER
  LEFT OUTER JOIN STMASTER ON ST_SERIAL_NUMBER.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN INV_INVOICE ON ST_SERIAL_NUMBER.INVOICENO = INV_INVOICE.INVOICENO
  LEFT JOIN ST_GOODS_RECEIVING ON ST_SERIAL_NUMBER.GRVNO = ST_GOODS_RECEIVING.GRVNO
  LEFT JOIN ST_GOODS_RECEIVING_DETAIL ON  ST_GOODS_RECEIVING_DETAIL.GRVDETAILNO = (select grvdetailno from ST_GOODS_RECEIVING_DETAIL where ST_SERIAL_NUMBER.GRVNO = ST_GOODS_RECEIVING_DETAIL.GRVNO AND ST_SERIAL_NUMBER.STOCKNO = ST_GOODS_RECEIVING_DETAIL.STOCKNO rows 1)
  left join stock_warehouse on stock_warehouse.warehouseno = ST_SERIAL_NUMBER.WAREHOUSENO
  left join INV_CREDITNOTE on INV_CREDITNOTE.creditnoteno =  ST_SERIAL_NUMBER.creditnoteno
  ]]></sql>.Value
        End Get
    End Property
    ''' <summary>
    ''' Wraps the full select text, unchanged, in SELECT count(*) FROM (...), so the count equals
    ''' the number of rows the select returns. An edit to one query text must be copied to the
    ''' other, or the count and the rows will disagree.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' The inner select is used as a derived table, so its column list does not change the
            ' count; only the FROM and join clauses decide how many rows there are.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,
  ST_SERIAL_NUMBER.SERIALNO,
  ST_SERIAL_NUMBER.INVOICENO,
  ST_SERIAL_NUMBER.CREDITNOTENO,
  ST_SERIAL_NUMBER.JOBCARDNO,
  ST_SERIAL_NUMBER.GRVNO,
  ST_SERIAL_NUMBER.STOCKNO,
  ST_SERIAL_NUMBER.SERIALNUMNO,
  ST_SERIAL_NUMBER.MEMO,
  ST_SERIAL_NUMBER.RTSNO,
  ST_SERIAL_NUMBER.BOM_PROD_RUNNO,
  ST_SERIAL_NUMBER.BOMNO,  
  STMASTER.INSTOCK,
  0 as qtytoprint,
  INV_INVOICE.INVOICEDATE,
  ST_GOODS_RECEIVING.SUPPLIER_INVOICE_DATE,
  ST_GOODS_RECEIVING.SUPPLIER_DOCNO,
  STMASTER.IS_CONSIGNMENT,
  ST_GOODS_RECEIVING_DETAIL.UNIT_PRICE_EXC as grn_unitprice_excl,
  ST_GOODS_RECEIVING_DETAIL.UNIT_PRICE_INC as grn_unitprice_incl,
  ST_SERIAL_NUMBER.STADJNO,
  ST_SERIAL_NUMBER.SALESORDERNO,
  ST_SERIAL_NUMBER.EXPIRY_DATE,
  ST_SERIAL_NUMBER.WAREHOUSENO,
  ST_SERIAL_NUMBER.WH_TRANSFER_ORDERNO,
  stock_warehouse.name as wh_name,
  0 as selected,
  iif(
  INV_INVOICE.INVOICENO is not null and 
  (ST_SERIAL_NUMBER.creditnoteno is null OR (ST_SERIAL_NUMBER.creditnoteno is not null AND INV_CREDITNOTE.creditnotedate > INV_INVOICE.INVOICEDATE) )
  ,1,0) as in_use,
  INV_CREDITNOTE.creditnotedate,
  ST_SERIAL_NUMBER.TAKENO,
  ST_SERIAL_NUMBER.IS_LOST    
FROM
  ST_SERIAL_NUMBER
  LEFT OUTER JOIN STMASTER ON ST_SERIAL_NUMBER.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN INV_INVOICE ON ST_SERIAL_NUMBER.INVOICENO = INV_INVOICE.INVOICENO
  LEFT JOIN ST_GOODS_RECEIVING ON ST_SERIAL_NUMBER.GRVNO = ST_GOODS_RECEIVING.GRVNO
  LEFT JOIN ST_GOODS_RECEIVING_DETAIL ON  ST_GOODS_RECEIVING_DETAIL.GRVDETAILNO = (select grvdetailno from ST_GOODS_RECEIVING_DETAIL where ST_SERIAL_NUMBER.GRVNO = ST_GOODS_RECEIVING_DETAIL.GRVNO AND ST_SERIAL_NUMBER.STOCKNO = ST_GOODS_RECEIVING_DETAIL.STOCKNO rows 1)
  left join stock_warehouse on stock_warehouse.warehouseno = ST_SERIAL_NUMBER.WAREHOUSENO
  left join INV_CREDITNOTE on INV_CREDITNOTE.creditnoteno =  ST_SERIAL_NUMBER.creditnoteno
  )]]></sql>.Value
        End Get
    End Property
End Class
End Namespace
