' Maps one INV_INVOICE_DETAILLOT row onto a DDbase entity: a quantity and a lot reference text,
' linked by nullable keys to an Inv_Invoice_Detail and a Stock_Lot. Every column setter runs the
' value through PropertyModify, stores it only on a real change and then calls PropertyHasChanged.
' The two key setters also turn 0 into Nothing, may check that the target row exists, and drop the
' held object. Each link has a lazy getter plus load, unload, isloaded and set methods that keep
' object and key in step through the _ddx context. Quantity is clamped to precision 18, scale 6
' unless the context is loading, and _FromSQLReader caps it on read as well.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Invoice
<System.Serializable(), DataContract()> _
Public Class Inv_Invoice_Detaillot
    Inherits DDbase


    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return "INV_INVOICE_DETAILLOT"
        End Get
    End Property
    ''' <summary>
    ''' Primary Key Property. 
    ''' Does not force a load of the object if not set.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            ' Reading goes through invdetaillotno; writing converts the Object to Int32 and runs
            ' the full setter.
            Return Me.invdetaillotno
        End Get
        Set(value As Object)
            Me.invdetaillotno = value
        End Set
    End Property
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "invdetaillotno"
        End Get
    End Property

    ''' <summary>
    ''' PRIMARY KEY [System.Int32]
    ''' </summary>
    ReadOnly Property invdetaillotno_NiceID() As String
        Get
            Return Me.invdetaillotno.ToString
        End Get
    End Property
    Dim _invdetaillotno As System.Int32
    ''' <summary>
    '''  [INV_INVOICE_DETAILLOT.INVDETAILLOTNO] ([System.Int32])
    ''' </summary>
    <DataMember()> Public Overridable Property invdetaillotno() As System.Int32
        Get
            Return _invdetaillotno
        End Get
        Set(value As System.Int32)
            Dim changed = False
            ' The value returned by PropertyModify replaces the argument before the comparison.
            value = PropertyModify("invdetaillotno", value)
            ' Only a differing value is stored, so assigning the same number raises no
            ' notification.
            If _invdetaillotno <> value Then
                changed = True
            End If
            If changed Then
                _invdetaillotno = value
                PropertyHasChanged("invdetaillotno")
            End If
        End Set
    End Property

    Dim _invoicedetailno As System.Nullable(Of System.Int32)
    ''' <summary>
    '''  [INV_INVOICE_DETAILLOT.INVOICEDETAILNO] ([System.Int32])
    ''' </summary>
    <DataMember()> Public Overridable Property invoicedetailno() As System.Nullable(Of System.Int32)
        Get
            Return _invoicedetailno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim changed = False
            ' Zero means no invoice detail: 0 becomes Nothing, and a Nothing value compares as
            ' Nothing, so it passes through unchanged.
            If value = 0 Then value = Nothing
            value = PropertyModify("invoicedetailno", value)
            If value Is Nothing Then
                If _invoicedetailno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_invoicedetailno) Then
                    changed = True
                End If
            End If
            If changed Then
                ' The check runs only with a context attached, a non-null key, the context not
                ' loading and __checkForeignExists on. A missing Inv_Invoice_Detail then throws
                ' DatabaseNotFoundException before the field changes.
                If Me._ddx IsNot Nothing AndAlso (value IsNot Nothing) AndAlso (Me._ddx._loading = False And Me.__checkForeignExists) AndAlso Not Me._ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice_Detail)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE_DETAIL #{0} Does Not Exist In Database [Inv_Invoice_Detaillot]", value))
                ' The held detail matches the old key, so it is cleared to force a fresh load for
                ' the new one.
                _Invoicedetail = Nothing
                _invoicedetailno = value
                PropertyHasChanged("invoicedetailno")
            End If
        End Set
    End Property

    Dim _Invoicedetail As Global.melredor.Invoice.Inv_Invoice_Detail = Nothing
    ''' <summary>
    '''  [INV_INVOICE_DETAILLOT.INVOICEDETAILNO] ([Inv_Invoice_Detail])
    ''' </summary>
    <JsonIgnore(), Browsable(True), IgnoreDataMember()>
    Public Overridable ReadOnly Property Invoicedetail() As Global.melredor.Invoice.Inv_Invoice_Detail
        Get
            If _invoicedetailno Is Nothing Then Return Nothing
            ' When the detail is not held, auto-load fetches it; otherwise access throws until
            ' loadInvoicedetail has been called. Auto-load can still give Nothing when no context
            ' is set.
            If _Invoicedetail Is Nothing Then
                If __AutoLoad Then
                    loadInvoicedetail()
                Else
                    Throw New Exception("Attempted to access Invoicedetail before calling loadInvoicedetail [INV_INVOICE_DETAIL]")
                End If
            End If
            Return _Invoicedetail
        End Get
    End Property
    ReadOnly Property invoicedetailno_NiceID() As String
        Get
            If Me.invoicedetailno Is Nothing Then Return Nothing
            Dim x = Me.invoicedetailno : Return x.ToString
        End Get
    End Property
    Function isloadedInvoicedetail() As Boolean
        If _Invoicedetail Is Nothing Then Return False Else Return True
    End Function
    Sub unloadInvoicedetail()
        _Invoicedetail = Nothing
    End Sub
    Sub loadInvoicedetail(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim __ddcontext As MelreDorContext = Me._ddx
        ' With no context, auto-load mode returns quietly and explicit use throws.
        If __ddcontext Is Nothing Then If Me.__AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadInvoicedetail")
        If _invoicedetailno Is Nothing Then
            _Invoicedetail = Nothing
            Exit Sub
        End If
        ' A held object already carrying the current key is kept unless reload is True.
        If _Invoicedetail IsNot Nothing AndAlso reload = False AndAlso _Invoicedetail.__primarykey = _invoicedetailno Then Exit Sub 'we have this item already loaded
        ' cached chooses the context's LoadCached over a plain Load.
        If cached Then _Invoicedetail = __ddcontext.LoadCached(Of Global.melredor.Invoice.Inv_Invoice_Detail)(_invoicedetailno) Else _Invoicedetail = __ddcontext.Load(Of Global.melredor.Invoice.Inv_Invoice_Detail)(_invoicedetailno)
    End Sub
    ''' <summary>
    ''' Links a detail without going through the invoicedetailno setter, so neither PropertyModify
    ''' nor the existence check runs.
    ''' </summary>
    Sub setInvoicedetail(ob As Global.melredor.Invoice.Inv_Invoice_Detail)
        Dim changed As Boolean
        If Me.isloadedInvoicedetail Then
            If Me.Invoicedetail IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Invoicedetail = ob
        ' Nothing clears key and object and jumps straight to the notification, which always
        ' fires.
        If ob Is Nothing Then _invoicedetailno = Nothing : changed = True : GoTo propch
        ' With the same key already set, e.g. 40 and an object keyed 40, the object is swapped in
        ' with no notification; any other key is copied as Int32 and notifies.
        If _invoicedetailno IsNot Nothing AndAlso _invoicedetailno = ob.__primarykey Then changed = False : Exit Sub
        _invoicedetailno = Convert.ToInt32(ob.__primarykey)
        changed = True
propch:
        If changed Then PropertyHasChanged("invoicedetailno")

    End Sub


    Dim _lot_reference As System.String
    ''' <summary>
    '''  [INV_INVOICE_DETAILLOT.LOT_REFERENCE] ([System.String])
    ''' </summary>
    <DataMember()> Public Overridable Property lot_reference() As System.String
        Get
            Return _lot_reference
        End Get
        Set(value As System.String)
            Dim changed = False
            If value IsNot Nothing Then
                ' Text beyond 255 characters is cut to 255 and treated as changed even if the cut
                ' result matches the stored text.
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
            End If
            value = PropertyModify("lot_reference", value)
            If value Is Nothing Then
                If _lot_reference IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_lot_reference) Then
                    changed = True
                End If
            End If
            If changed Then
                _lot_reference = value
                PropertyHasChanged("lot_reference")
            End If
        End Set
    End Property

    Dim _lotno As System.Nullable(Of System.Int32)
    ''' <summary>
    '''  [INV_INVOICE_DETAILLOT.LOTNO] ([System.Int32])
    ''' </summary>
    <DataMember()> Public Overridable Property lotno() As System.Nullable(Of System.Int32)
        Get
            Return _lotno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim changed = False
            ' A lot number of 0 is stored as Nothing, so 0 never links a lot.
            If value = 0 Then value = Nothing
            value = PropertyModify("lotno", value)
            If value Is Nothing Then
                If _lotno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_lotno) Then
                    changed = True
                End If
            End If
            If changed Then
                ' Same conditions as for the invoice detail, checked here against Stock_Lot; a
                ' failed check throws and keeps the old lotno.
                If Me._ddx IsNot Nothing AndAlso (value IsNot Nothing) AndAlso (Me._ddx._loading = False And Me.__checkForeignExists) AndAlso Not Me._ddx.Exists(Of melredor.DD.Stock.Stock_Lot)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Inv_Invoice_Detaillot]", value))
                ' Clears the held lot so that Lot reloads for the new key.
                _Lot = Nothing
                _lotno = value
                PropertyHasChanged("lotno")
            End If
        End Set
    End Property

    Dim _Lot As melredor.DD.Stock.Stock_Lot = Nothing
    ''' <summary>
    '''  [INV_INVOICE_DETAILLOT.LOTNO] ([melredor.DD.Stock.Stock_Lot])
    ''' </summary>
    <JsonIgnore(), Browsable(True), IgnoreDataMember()>
    Public Overridable ReadOnly Property Lot() As melredor.DD.Stock.Stock_Lot
        Get
            If _lotno Is Nothing Then Return Nothing
            ' When the lot is not held, auto-load calls loadLot; without auto-load, access before
            ' loadLot throws.
            If _Lot Is Nothing Then
                If __AutoLoad Then
                    loadLot()
                Else
                    Throw New Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
                End If
            End If
            Return _Lot
        End Get
    End Property
    ReadOnly Property lotno_NiceID() As String
        Get
            If Me.lotno Is Nothing Then Return Nothing
            Dim x = Me.lotno : Return x.ToString
        End Get
    End Property
    Function isloadedLot() As Boolean
        If _Lot Is Nothing Then Return False Else Return True
    End Function
    Sub unloadLot()
        _Lot = Nothing
    End Sub
    Sub loadLot(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim __ddcontext As MelreDorContext = Me._ddx
        ' No context: quiet return under auto-load, an exception otherwise.
        If __ddcontext Is Nothing Then If Me.__AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadLot")
        If _lotno Is Nothing Then
            _Lot = Nothing
            Exit Sub
        End If
        ' A held lot with the current key is reused unless reload is True.
        If _Lot IsNot Nothing AndAlso reload = False AndAlso _Lot.__primarykey = _lotno Then Exit Sub 'we have this item already loaded
        If cached Then _Lot = __ddcontext.LoadCached(Of melredor.DD.Stock.Stock_Lot)(_lotno) Else _Lot = __ddcontext.Load(Of melredor.DD.Stock.Stock_Lot)(_lotno)
    End Sub
    ''' <summary>
    ''' Sets lot and lotno together, bypassing the lotno setter, its PropertyModify call and its
    ''' existence check.
    ''' </summary>
    Sub setLot(ob As melredor.DD.Stock.Stock_Lot)
        Dim changed As Boolean
        If Me.isloadedLot Then
            If Me.Lot IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Lot = ob
        If ob Is Nothing Then _lotno = Nothing : changed = True : GoTo propch
        ' For example, lotno 3 and a lot keyed 3 stores the object without notifying, while a lot
        ' keyed 8 sets lotno to 8 and notifies; Nothing clears both and always notifies.
        If _lotno IsNot Nothing AndAlso _lotno = ob.__primarykey Then changed = False : Exit Sub
        _lotno = Convert.ToInt32(ob.__primarykey)
        changed = True
propch:
        If changed Then PropertyHasChanged("lotno")

    End Sub


    Dim _quantity As System.Decimal
    ''' <summary>
    '''  [INV_INVOICE_DETAILLOT.QUANTITY] ([System.Decimal])
    ''' </summary>
    <DataMember()> Public Overridable Property quantity() As System.Decimal
        Get
            Return _quantity
        End Get
        Set(value As System.Decimal)
            Dim changed = False
            ' Values outside the limits from MaxValuePrecisionScale(18, 6) and
            ' MinValuePrecisionScale(18, 6) are clamped when no context is set or it is not
            ' loading; while the context loads, the value is kept as given. The clamped value
            ' still passes through PropertyModify afterwards.
            If value > MaxValuePrecisionScale(18, 6) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then
                value = MaxValuePrecisionScale(18, 6)
            End If
            If value < MinValuePrecisionScale(18, 6) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then
                value = MinValuePrecisionScale(18, 6)
            End If
            value = PropertyModify("quantity", value)
            ' Decimal equality ignores trailing zeros, so assigning 1.50 over 1.5 is no change.
            If _quantity <> value Then
                changed = True
            End If
            If changed Then
                _quantity = value
                PropertyHasChanged("quantity")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Navigation names Invoicedetail and Lot are listed with the nullable Int32 type of their
    ''' keys.
    ''' </summary>
    Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
        Dim d As New System.Collections.Generic.Dictionary(Of String, System.Type)(5)
        d("invdetaillotno") = GetType(System.Int32)
        d("invoicedetailno") = GetType(System.Nullable(Of System.Int32))
        d("Invoicedetail") = GetType(System.Nullable(Of System.Int32))
        d("lot_reference") = GetType(System.String)
        d("lotno") = GetType(System.Nullable(Of System.Int32))
        d("Lot") = GetType(System.Nullable(Of System.Int32))
        d("quantity") = GetType(System.Decimal)
        Return d
    End Function
    ''' <summary>
    ''' Shadows hides the base member so that this type's field map goes to
    ''' DDbase.SanitizeDictionary.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Update this object from a dictionary of values, sanitized against the table fields
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        ' Direct field writes skip zero-to-Nothing, truncation, clamping, PropertyModify, the
        ' existence checks and notifications, and held objects are not cleared. Missing names
        ' leave fields untouched, and DBNull gives Nothing, which is 0 for invdetaillotno and
        ' quantity.
        Dim outvalue As Object = Nothing
        If dict.TryGetValue("invdetaillotno", outvalue) Then
            If outvalue Is DBNull.Value Then _invdetaillotno = Nothing Else _invdetaillotno = CType(outvalue, System.Int32)
        End If

        If dict.TryGetValue("invoicedetailno", outvalue) Then
            If outvalue Is DBNull.Value Then _invoicedetailno = Nothing Else _invoicedetailno = CType(outvalue, System.Nullable(Of System.Int32))
        End If

        If dict.TryGetValue("lot_reference", outvalue) Then
            If outvalue Is DBNull.Value Then _lot_reference = Nothing Else _lot_reference = CType(outvalue, System.String)
        End If

        If dict.TryGetValue("lotno", outvalue) Then
            If outvalue Is DBNull.Value Then _lotno = Nothing Else _lotno = CType(outvalue, System.Nullable(Of System.Int32))
        End If

        If dict.TryGetValue("quantity", outvalue) Then
            If outvalue Is DBNull.Value Then _quantity = Nothing Else _quantity = CType(outvalue, System.Decimal)
        End If
    End Sub
    ''' <summary>
    ''' Create a dictionary of values representing the object
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' Column values only; the loaded detail and lot are not included, and null keys are stored
        ' as Nothing.
        Dim dict As New System.Collections.Generic.Dictionary(Of String, Object)(5)
        dict("invdetaillotno") = _invdetaillotno
        dict("invoicedetailno") = _invoicedetailno
        dict("lot_reference") = _lot_reference
        dict("lotno") = _lotno
        dict("quantity") = _quantity
        Return dict
    End Function

    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = Nothing

        ' colidx maps column names to reader ordinals; unlisted columns are skipped and their
        ' fields keep their values.
        If colidx.TryGetValue("invdetaillotno", i) Then
            If reader.IsDBNull(i) Then _invdetaillotno = Nothing Else _invdetaillotno = reader.GetInt32(i)
        End If

        If colidx.TryGetValue("invoicedetailno", i) Then
            If reader.IsDBNull(i) Then _invoicedetailno = Nothing Else _invoicedetailno = reader.GetInt32(i)
        End If

        If colidx.TryGetValue("lot_reference", i) Then
            If reader.IsDBNull(i) Then _lot_reference = Nothing Else _lot_reference = reader.GetString(i)
        End If

        If colidx.TryGetValue("lotno", i) Then
            If reader.IsDBNull(i) Then _lotno = Nothing Else _lotno = reader.GetInt32(i)
        End If

        If colidx.TryGetValue("quantity", i) Then
            ' Only the upper limit is applied on read, through Math.Min; values below the minimum
            ' are kept, and a NULL quantity becomes 0.
            If reader.IsDBNull(i) Then _quantity = Nothing Else _quantity = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(18, 6))
        End If

    End Sub

End Class

End Namespace
