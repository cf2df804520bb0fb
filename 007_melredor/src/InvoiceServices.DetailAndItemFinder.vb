''' <summary>
''' Wraps one document line from an invoice, job card, quote, sales order or credit note in a common
''' shape for price and VAT totals, and finds stock items from a scanned or typed code. The ForLine
''' overloads copy the pricing fields, flags and VAT type from the source line, keep the source in
''' Origin and run Calc, which derives the exclusive, inclusive, discount and VAT amounts. The
''' Origin-backed properties read and write straight through to the source line by matching its
''' exact runtime type. ItemFinder tries its lookups in a fixed order and returns the first hit.
''' </summary>
Public Class InvoiceServices_Detail
    ''' <summary>
    ''' Only Calc's VAT-type branch fills this. A line without a VAT type keeps whatever value was
    ''' there, which is zero on a new instance.
    ''' </summary>
    Public Property VatAmount As Decimal
    Public linetotal_inc As Decimal
    Public discount_perc As Decimal
    Public unitprice_exc As Decimal
    Public linetotal_exc As Decimal
    ''' <summary>
    ''' Unrounded exclusive total after the discount and the sign. Calc passes this value, not the
    ''' rounded linetotal_exc, into the VAT calculations.
    ''' </summary>
    Public Property linetotal_exc_notrounded As Decimal
    Public Property line_discount_amt As Decimal
    ''' <summary>
    ''' When this is Nothing, Calc takes the inclusive total from unitprice_inc. When it has a
    ''' value, Vattype must also be set, or Calc fails on the call into it.
    ''' </summary>
    Public vattypeno As Integer?
    Public Vattype As Common.C_Vattable = Nothing
    Public unitprice_inc As Decimal
    Public quantity As Decimal
    Public stockno As Integer?
    Public groupno As Integer?
    ''' <summary>
    ''' Copied from the source line's rule action field and never written back. Job card, quote and
    ''' sales order lines hold it in inv_rule_actionno.
    ''' </summary>
    Public Property _temp_rule_actionno As Integer? = Nothing

    ''' <summary>
    ''' Writes only to the source line, not to the local quantity field. Calc keeps using the old
    ''' quantity until the detail is rebuilt with ForLine.
    ''' </summary>
    WriteOnly Property LineQuantity As Decimal
        Set(value As Decimal)
            ' The match compares exact Type objects, so a subclass of a listed type falls to Case
            ' Else and throws NotImplementedException. A Nothing Origin throws before the match is
            ' reached.
            Dim originType As Type = Me.Origin.GetType
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    ln.quantity = value
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    ln.quantity = value
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    ln.quantity = value
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    ln.quantity = value
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select
        End Set
    End Property

    ReadOnly Property Lookupcode As String
        Get
            ' Job card lines hold their code in StCode, while the other three line types use
            ' lookupcode.
            Dim originType As Type = Me.Origin.GetType()
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    Return (ln.StCode)
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    Return (ln.lookupcode)
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    Return (ln.lookupcode)
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    Return (ln.lookupcode)
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The description exists only on the source line; this object keeps no copy of it.
    ''' </summary>
    Property Description As String
        Get
            Dim originType As Type = Me.Origin.GetType()
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    Return (ln.Description)
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    Return (ln.description)
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    Return (ln.description)
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    Return (ln.description)
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select
        End Get
        Set(value As String)
            Dim originType As Type = Me.Origin.GetType()
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    ln.description = value
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    ln.description = value
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    ln.description = value
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    ln.description = value
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the source line's discount_perc, which is separate from the discount_perc
    ''' field copied at construction. Calc uses the copied field, so setting this does not change
    ''' the totals.
    ''' </summary>
    Property line_discount_perc As Decimal
        Get
            Dim originType As Type = Me.Origin.GetType()
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    Return (ln.discount_perc)
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    Return (ln.discount_perc)
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    Return (ln.discount_perc)
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    Return (ln.discount_perc)
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select

        End Get
        Set(value As Decimal)
            Dim originType As Type = Me.Origin.GetType()
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    ln.discount_perc = value
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    ln.discount_perc = value
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    ln.discount_perc = value
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    ln.discount_perc = value
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select
        End Set
    End Property


    ''' <summary>
    ''' Passes through to the source line's unitprice_inc. Setting it does not update the copied
    ''' unitprice_inc or any computed total.
    ''' </summary>
    Property line_unit_price_incl As Decimal
        Get
            Dim originType As Type = Me.Origin.GetType()
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    Return (ln.unitprice_inc)
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    Return (ln.unitprice_inc)
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    Return (ln.unitprice_inc)
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    Return (ln.unitprice_inc)
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select
        End Get
        Set(value As Decimal)
            Dim originType As Type = Me.Origin.GetType()
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    ln.unitprice_inc = value
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    ln.unitprice_inc = value
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    ln.unitprice_inc = value
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    ln.unitprice_inc = value
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select
        End Set
    End Property


    ''' <summary>
    ''' Reads and writes the rule trigger marker on the source line itself, while
    ''' _temp_rule_triggerline_idx below is a copy held on this object.
    ''' </summary>
    Property line_rule_triggerno As Integer?
        Get
            Dim originType As Type = Me.Origin.GetType()
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    Return (ln._temp_rule_triggerno)
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    Return (ln._temp_rule_triggerno)
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    Return (ln._temp_rule_triggerno)
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    Return (ln._temp_rule_triggerno)
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select

        End Get
        Set(value As Integer?)
            Dim originType As Type = Me.Origin.GetType()
            Select Case originType

                Case GetType(melredor.Jobcard_.Jobdetails)
                    Dim ln As melredor.Jobcard_.Jobdetails = Me.Origin
                    ln._temp_rule_triggerno = value
                Case GetType(melredor.Invoice.Inv_Invoice_Detail)
                    Dim ln As melredor.Invoice.Inv_Invoice_Detail = Me.Origin
                    ln._temp_rule_triggerno = value
                Case GetType(melredor.Quote.Qu_Sales_Order_Detail)
                    Dim ln As melredor.Quote.Qu_Sales_Order_Detail = Me.Origin
                    ln._temp_rule_triggerno = value
                Case GetType(melredor.Quote.Quotedetail)
                    Dim ln As melredor.Quote.Quotedetail = Me.Origin
                    ln._temp_rule_triggerno = value
                Case Else
                    Throw New NotImplementedException(originType.ToString)
            End Select
        End Set
    End Property
    ''' <summary>
    ''' ForLine copies this from the source line, so changing it here does not change the line.
    ''' </summary>
    Public Property _temp_rule_triggerline_idx As Integer? = Nothing
    'Inv_Invoice_Detail

    Public Origin As Object

    ''' <summary>
    ''' When True, Calc flips the sign of both the exclusive and the inclusive totals. This makes
    ''' trade-ins, discount items and returns subtract from the document total.
    ''' </summary>
    Public hasNegativeEffect As Boolean = False

    ''' <summary>
    ''' Returns an all-zero detail with no Origin. Calc is not run on it, so every total stays zero.
    ''' </summary>
    Public Shared Function Blank() As InvoiceServices_Detail
        Return New InvoiceServices_Detail()
    End Function

    Public Shared Function ForLine(line As melredor.Invoice.Inv_Invoice_Detail) As InvoiceServices_Detail
        ' A rejected line adds zero to the totals. Its Origin is Nothing, so the Origin-backed
        ' properties throw if they are used on it.
        If line.stockno Is Nothing OrElse line.is_grouper Then Return Blank()

        Dim idetail = New InvoiceServices_Detail

        idetail.unitprice_exc = line.unitprice_exc
        idetail.unitprice_inc = line.unitprice_inc
        idetail.discount_perc = line.discount_perc
        idetail.quantity = line.quantity

        ' Or does not short-circuit, so all four flags are read. line.Stock must therefore be
        ' loaded for every line that passes the check above.
        idetail.hasNegativeEffect = line.Stock.is_trade_in Or line.Stock.is_discount Or line.is_return Or line.is_tradein

        idetail.vattypeno = line.vattypeno
        If idetail.vattypeno IsNot Nothing Then
            ' Vattype is copied only when a VAT type number exists, matching the branch Calc
            ' chooses.
            idetail.Vattype = line.Vattype
        End If

        idetail._temp_rule_actionno = line._temp_rule_actionno
        idetail._temp_rule_triggerline_idx = line._temp_rule_triggerline_idx
        If line.stockno IsNot Nothing Then
            idetail.stockno = line.stockno
            idetail.groupno = line.Stock.groupno
        End If

        ' Origin is set after all the copies, and Calc runs last on the copied values.
        idetail.Origin = line

        idetail.Calc()

        Return idetail
    End Function

    Public Shared Function ForLine(line As melredor.Jobcard_.Jobdetails) As InvoiceServices_Detail
        If line.stockno Is Nothing OrElse line.is_grouper Then Return Blank()

        Dim idetail = New InvoiceServices_Detail

        idetail.unitprice_exc = line.unitprice_exc
        idetail.unitprice_inc = line.unitprice_inc
        idetail.discount_perc = line.discount_perc
        idetail.quantity = line.quantity

        idetail.hasNegativeEffect = line.Stock.is_trade_in Or line.Stock.is_discount Or line.is_return Or line.is_tradein

        ' Job card lines name their VAT fields vatno and Vat.
        idetail.vattypeno = line.vatno
        If idetail.vattypeno IsNot Nothing Then
            idetail.Vattype = line.Vat
        End If

        idetail._temp_rule_actionno = line.inv_rule_actionno
        idetail._temp_rule_triggerline_idx = line._temp_rule_triggerline_idx

        If line.stockno IsNot Nothing Then
            idetail.stockno = line.stockno
            idetail.groupno = line.Stock.groupno
        End If

        idetail.Origin = line

        idetail.Calc()
        Return idetail
    End Function

    Public Shared Function ForLine(line As melredor.Invoice.Inv_Creditnote_Detail) As InvoiceServices_Detail
        ' Credit note lines skip the is_grouper check. Only the price and VAT inputs are copied;
        ' Origin, stock, group and rule fields are not.
        If line.stockno Is Nothing Then Return Blank()

        Dim idetail = New InvoiceServices_Detail

        idetail.unitprice_exc = line.unitprice_exc
        idetail.unitprice_inc = line.unitprice_inc
        idetail.discount_perc = line.discount_perc
        idetail.quantity = line.quantity

        ' This negative-effect test leaves out the line-level is_tradein flag that the other
        ' overloads include.
        idetail.hasNegativeEffect = line.Stock.is_trade_in Or line.Stock.is_discount Or line.is_return

        idetail.vattypeno = line.vattypeno
        If idetail.vattypeno IsNot Nothing Then
            idetail.Vattype = line.Vattype
        End If

        idetail.Calc()

        Return idetail
    End Function

    ''' <summary>
    ''' Quote lines keep the rule action in inv_rule_actionno, as job card lines do.
    ''' </summary>
    Public Shared Function ForLine(line As melredor.Quote.Quotedetail) As InvoiceServices_Detail
        If line.stockno Is Nothing OrElse line.is_grouper Then Return Blank()

        Dim idetail = New InvoiceServices_Detail

        idetail.unitprice_exc = line.unitprice_exc
        idetail.unitprice_inc = line.unitprice_inc
        idetail.discount_perc = line.discount_perc
        idetail.quantity = line.quantity

        idetail.hasNegativeEffect = line.Stock.is_trade_in Or line.Stock.is_discount Or line.is_return Or line.is_tradein

        idetail.vattypeno = line.vattypeno
        If idetail.vattypeno IsNot Nothing Then
            idetail.Vattype = line.Vattype
        End If

        idetail._temp_rule_actionno = line.inv_rule_actionno
        idetail._temp_rule_triggerline_idx = line._temp_rule_triggerline_idx

        idetail.stockno = line.stockno
        idetail.groupno = line.Stock.groupno

        idetail.Origin = line

        idetail.Calc()
        Return idetail
    End Function

    ''' <summary>
    ''' Sales order lines keep the rule action in inv_rule_actionno, as job card lines do.
    ''' </summary>
    Public Shared Function ForLine(line As melredor.Quote.Qu_Sales_Order_Detail) As InvoiceServices_Detail
        If line.stockno Is Nothing OrElse line.is_grouper Then Return Blank()

        Dim idetail = New InvoiceServices_Detail

        idetail.unitprice_exc = line.unitprice_exc
        idetail.unitprice_inc = line.unitprice_inc
        idetail.discount_perc = line.discount_perc
        idetail.quantity = line.quantity

        idetail.hasNegativeEffect = line.Stock.is_trade_in Or line.Stock.is_discount Or line.is_return Or line.is_tradein

        idetail.vattypeno = line.vattypeno
        If idetail.vattypeno IsNot Nothing Then
            idetail.Vattype = line.Vattype
        End If

        idetail._temp_rule_actionno = line.inv_rule_actionno
        idetail._temp_rule_triggerline_idx = line._temp_rule_triggerline_idx

        idetail.stockno = line.stockno
        idetail.groupno = line.Stock.groupno

        idetail.Origin = line

        idetail.Calc()
        Return idetail
    End Function

    ''' <summary>
    ''' Derives the line totals from the copied fields. Example: unitprice_exc 100, quantity 2 and
    ''' discount_perc 10 give line_prc_decimal 0.9, line_discount_amt 20 and
    ''' linetotal_exc_notrounded 180, or -180 when hasNegativeEffect is set. linetotal_exc is that
    ''' value rounded by SmartRound to 2 places.
    ''' </summary>
    Public Sub Calc()
        Dim line_prc_decimal As Decimal = (100 - Me.discount_perc) / 100D

        ' The discount amount is not flipped by hasNegativeEffect, unlike the totals.
        line_discount_amt = (unitprice_exc * quantity) * discount_perc / 100

        If hasNegativeEffect Then
            linetotal_exc_notrounded = (unitprice_exc * quantity) * line_prc_decimal * -1
        Else
            linetotal_exc_notrounded = (unitprice_exc * quantity) * line_prc_decimal
        End If

        linetotal_exc = AppCore.Utils.SmartRound(linetotal_exc_notrounded, 2)

        Dim linetotal_inc As Decimal = 0
        ' With no VAT type, the inclusive total is worked out separately from unitprice_inc, not
        ' from the exclusive total. VatAmount is left unchanged in this case.
        If vattypeno Is Nothing Then
            linetotal_inc = AppCore.Utils.SmartRound((unitprice_inc * quantity) * line_prc_decimal, 2)
            ' The rounding happens before the sign flip, so a negative line is exactly the mirror
            ' of its positive rounded value.
            If hasNegativeEffect Then
                linetotal_inc *= -1
            End If
        Else
            ' VAT is asked for on the absolute unrounded total. Positive and negative lines
            ' therefore pass the same magnitude.
            Dim vatamt = Vattype.amountFromExclusive(Math.Abs(Me.linetotal_exc_notrounded), False)
            Me.VatAmount = vatamt

            ' This branch applies no separate sign flip; the signed exclusive value is what is
            ' passed in. The result is then rounded to 2 places with SmartRoundPreferRoundNumber.
            linetotal_inc = Vattype.InclusiveFromExclusive(Me.linetotal_exc_notrounded, False, 3)
            linetotal_inc = AppCore.Utils.SmartRoundPreferRoundNumber(linetotal_inc, 2)
        End If

        ' The local variable shadows the field of the same name, and only this assignment updates
        ' the field.
        Me.linetotal_inc = linetotal_inc
    End Sub
End Class

''' <summary>
''' Resolves a typed or scanned code to a stock number. Each lookup returns Nothing when nothing
''' matches.
''' </summary>
Public Class ItemFinder

    ''' <summary>
    ''' The constructor always sets stockno. unitno, qty and lotno stay Nothing unless a
    ''' multiple-barcode row supplies them, and lookupcode holds the code as stored.
    ''' </summary>
    Public Class ItemFinderResult
        Public Property stockno As Integer
        Public Property unitno As Integer? = Nothing
        Public Property qty As Decimal? = Nothing
        Public Property lotno As Integer? = Nothing
        Public Property lookupcode As String = ""

        Public Sub New(stockno As Integer)
            Me.stockno = stockno
        End Sub
    End Class

    Public Shared Function FindByMainBarcode(ddx As MelreDorContext, sbarcode As String) As ItemFinderResult
        ' The input is cut to 25 characters before the compare, so a longer scan matches a barcode
        ' equal to its first 25 characters.
        sbarcode = Left(sbarcode, 25)
        ' The comparison is case-insensitive on both sides, and the code is passed as a parameter.
        ' With several matches the first row returned is used, and no ORDER BY fixes which one
        ' that is.
        Dim l = ddx.getSQLvalues("select stockno,barcode from stmaster where lower(barcode)=lower(@barcode)",
                              New With {.barcode = sbarcode})
        If l.Count = 0 Then Return Nothing
        Dim firstdict = l.First()
        Dim ires As New ItemFinderResult(firstdict("stockno"))
        ires.lookupcode = firstdict("barcode")
        Return ires
    End Function

    Public Shared Function FindByMPLU(ddx As MelreDorContext, sbarcode As String) As ItemFinderResult
        sbarcode = Left(sbarcode, 25)

        'Try finding a match in the multicode table
        Dim q = New MelreDorQuery(Of Stock.St_Multiple_Barcode)(ddx)
        ' Matches case-insensitively against the alternate-barcode table through the query builder
        ' rather than raw SQL.
        q.addWhereStringInsensitive("barcode", sbarcode)
        q.Run()

        If q.List.Count = 0 Then Return Nothing

        Dim detailfl = q.List.First
        Dim ires As New ItemFinderResult(detailfl.stockno)

        ires.unitno = detailfl.unitno
        ires.lotno = detailfl.lotno
        ' A zero or negative quantity on the barcode row leaves qty as Nothing, so the result
        ' reports no quantity.
        If detailfl.quantity > 0 Then
            ires.qty = detailfl.quantity
        End If
        ires.lookupcode = detailfl.barcode

        Return ires
    End Function

    Public Shared Function FindByStCode(ddx As MelreDorContext, sStCode As String) As ItemFinderResult
        ' Stock codes are cut to 24 characters, one fewer than barcodes.
        sStCode = Left(sStCode, 24)
        Dim l = ddx.getSQLvalues("select stockno,stcode from stmaster where lower(stcode)=lower(@stcode)",
                              New With {.stcode = sStCode})
        If l.Count = 0 Then Return Nothing
        Dim firstdict = l.First()
        Dim ires As New ItemFinderResult(firstdict("stockno"))
        ires.lookupcode = firstdict("stcode")
        Return ires
    End Function

    ''' <summary>
    ''' Find a code that has the given pattern, only if it's a unique match
    ''' </summary>
    Public Shared Function FindByStCodeFuzzy(ddx As MelreDorContext, sStCode As String) As ItemFinderResult
        ' A blank code would become "%%" and match every active item, so it is rejected first.
        If String.IsNullOrWhiteSpace(sStCode) Then Return Nothing

        ' The code is cut to 23 characters before the % wrappers are added.
        sStCode = Left(sStCode, 23)

        ' This is a contains-match on active items only, and any % or _ in the input also acts as
        ' a LIKE wildcard. Example: "AB1" matches "XAB12" if that is the only active code
        ' containing it.
        Dim l = ddx.getSQLvalues(
            "select stockno,stcode from stmaster where ISACTIVE = 1 AND lower(stcode) LIKE lower(@stcode)",
            New With {.stcode = "%" & sStCode & "%"})
        If l.Count = 0 Then Return Nothing
        ' Several matches are treated as no match, so an ambiguous fragment never picks one item
        ' at random.
        If l.Count > 1 Then Return Nothing

        Dim firstdict = l.First()
        Dim ires As New ItemFinderResult(firstdict("stockno"))
        ires.lookupcode = firstdict("stcode")
        Return ires
    End Function


    ''' <summary>
    ''' Tries each lookup in a fixed order and returns the first hit. An exact main barcode wins
    ''' over an alternate barcode, which wins over an exact stock code, which wins over a partial
    ''' match. Example: if "ABC" is both a barcode and a stock code, the barcode row's stock number
    ''' is returned.
    ''' </summary>
    Public Shared Function FindByScancode(ddx As MelreDorContext, scancode As String, Optional DoPartialMatch As Boolean = True) As ItemFinderResult
        Dim firesult As ItemFinderResult = Nothing

        firesult = ItemFinder.FindByMainBarcode(ddx, scancode)
        If firesult IsNot Nothing Then Return firesult

        firesult = ItemFinder.FindByMPLU(ddx, scancode)
        If firesult IsNot Nothing Then Return firesult

        firesult = ItemFinder.FindByStCode(ddx, scancode)
        If firesult IsNot Nothing Then Return firesult

        ' AndAlso skips the config read when the caller turns partial matching off. True is passed
        ' as the fallback value for the setting.
        If DoPartialMatch AndAlso ddx.Config.getConfigBool("invoice.scan.allowpartialmatch", True) Then
            firesult = ItemFinder.FindByStCodeFuzzy(ddx, scancode)
            If firesult IsNot Nothing Then Return firesult
        End If

        Return Nothing
    End Function

End Class
