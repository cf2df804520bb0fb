' Wraps one line of a recurring invoice: it validates the line against its stock item, stock
' group, tax type and the parent invoice's tax system, and computes signed line totals and VAT.
' Price edits flow through PropertyModify, which makes prices positive and forces gift-voucher
' quantities to 1. They then reach the PropertyChanged handler, which derives the other price from
' the tax type and calls Calc. Reset and ResetPrice refill description, tax type and pricing from
' the stock item and the recurring invoice's customer and branch. Grouper lines skip validation,
' price syncing and totals.
Imports melredor.Invoice
Imports AppCore

Namespace Invoice
Public Class Inv_Recur_Invoice_Detail
    Inherits DD.Invoice.Inv_Recur_Invoice_Detail
    Implements IDetailObject(Of Inv_Recur_Invoice)

    Sub Init(ddx As MelreDorContext)

        ' Keeps the context, whose loading flag and default tax system are read by the other
        ' methods here.
        _ddx = ddx

    End Sub


    ''' <summary>
    ''' Builds a new one-item binding list holding only this line on every call, so the line can be
    ''' bound where a list is expected.
    ''' </summary>
    Public ReadOnly Property ExtraDetail As ComponentModel.BindingList(Of Inv_Recur_Invoice_Detail)
        Get
            Dim NewDetail As New ComponentModel.BindingList(Of Inv_Recur_Invoice_Detail)
            NewDetail.Add(Me)
            Return NewDetail
        End Get
    End Property

    Public Function isValid() As Boolean

        ClearErrors()

        ' Grouper lines carry no stock or totals, so they pass without any of the checks below.
        If is_grouper = True Then Return True

        ' The stock item, its group and its unit are loaded first because the checks below read
        ' them; checks stop at the first failure, leaving one column error set.
        loadStock(False, False)
        Stock.loadGroup(False, False)
        loadStock_Unit(False, False)

        ' Trade-in items may have a zero or negative quantity; every other item needs more than
        ' zero.
        If quantity <= 0 AndAlso Not Stock.is_trade_in Then
            _error = TR("Quantity equals or below Zero(0)", Nothing)
            SetColumnError("quantity", _error)
            Return False
        End If


        If Stock.is_discontinued AndAlso Stock.instock <= 0 Then
            SetColumnError("stockno", "Item discontinued with no stock on hand")
            Return False
        End If

        If discount_perc > Stock.Group.maximum_line_discount Then
            _error = TR("Discount larger than maximum allowed by stock group", Nothing)
            SetColumnError("discount_perc", _error)
            Return False
        End If

        If vattypeno Is Nothing Then
            _error = TR("Empty tax type", Nothing)
            SetColumnError("vattypeno", _error)
            Return False

        Else

            loadVattype(False, False)

            ' The tax type must belong to the same tax system as the parent recurring invoice.
            If Vattype.taxsystemno <> Recurinvoice.taxsystemno Then
                _error = TR("Tax Not Part Of Selected Tax System", Nothing)
                SetColumnError("vattypeno", _error)
                Return False
            End If

        End If

        If Not Stock.isValidExtended() Then
            SetColumnError("", $"Stock Item: {Stock.stcode} - {Stock._error}")
            Return False
        End If

        'Maybe valid to have a discount on a DISCOUNT stock item? as long as the total Invoice value can't become NEGATIVE or ZERO

        If Stock.is_discount AndAlso discount_perc <> 0 Then
            SetColumnError("discount_perc", "Discount invalid on Discount Item")
            Return False

        End If

        Return True
    End Function

    'Allow user to input negative numbers, and convert to positive... ( "Save Credit Note" to change back to negative ) - used by POS Credit Note 
    'Also, allow user to enter a Stock Qty of 1 only for Gift Vouchers

    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object

        ' Values arriving while a record loads, or while the context loads, are passed through
        ' untouched.
        If __LoadingMode Then Return value 'Don't Allow changes during the loading stage
        If _ddx IsNot Nothing AndAlso _ddx._loading Then Return value

        ' Prices are only made positive once a stock item is chosen; for example, -25.00 becomes
        ' 25.00.
        If propName = "unitprice_exc" Or propName = "unitprice_inc" Then
            If stockno Is Nothing Then Return value
            Dim price As Decimal = value

            value = Math.Abs(price)
        End If

        If propName = "quantity" Then

            Call loadStock(False, False)

            If Stock.is_giftvoucher Then

                value = 1

            End If

        End If


        Return MyBase.PropertyModify(propName, value)
    End Function

    Public Sub Calc()
        If is_grouper = True Then Return ' Grouper Line does not have a total amount

        ' Turns a percentage discount into a multiplier: 10 gives (100 - 10) / 100 = 0.9.
        Dim rdiscount_perc = (100 - discount_perc) / 100

        ' Trade-in and discount items are negated. At unitprice_exc 100, quantity 2 and 10%
        ' discount, a normal line gives 180.00, while a trade-in gives -180.00.
        If Stock.is_trade_in Or Stock.is_discount Then
            linetotal_exc = Utils.SmartRound(unitprice_exc * quantity * rdiscount_perc * -1, 2)
            linetotal_inc = Utils.SmartRound(unitprice_inc * quantity * rdiscount_perc * -1, 2)
        Else
            linetotal_exc = Utils.SmartRound(unitprice_exc * quantity * rdiscount_perc, 2)
            linetotal_inc = Utils.SmartRound(unitprice_inc * quantity * rdiscount_perc, 2)
        End If

        ' VAT is the difference of the two rounded totals, so it carries the same sign as the
        ' line.
        vatamount = linetotal_inc - linetotal_exc

    End Sub

    Public Sub Reset()


        Call loadStock(False, False)
        Call loadStock_Unit(False, False)
        Call loadRecurinvoice(False, False)

        ResetDescription()
        ' The tax type is set before ResetPrice, because the choice between inclusive and
        ' exclusive pricing reads vattypeno.
        Me.setVattype(Stock.VatForSale(_ddx.DefaultTaxSystem, Recurinvoice.Cust, False))
        ResetPrice()

    End Sub

    Public Sub ResetDescription()

        lookupcode = Stock.stcode
        description = Stock.description1

    End Sub

    Public Sub ResetPrice()

        Call loadStock(False, False)
        Call loadStock_Unit(False, False)

        With Stock
            ' This Return exits the whole method when no recurring invoice is set, leaving the
            ' prices unchanged.
            If Recurinvoice Is Nothing Then Return

            ' Only one of the two prices is set here; when that raises PropertyChanged, the
            ' handler below derives the other from the tax type.
            If melredor.Stock.Stock_Unit_Price.UseInclusive(Stock_Unit, _ddx.DefaultTaxSystem, Recurinvoice.Cust, vattypeno) Then

                unitprice_inc = .getPrice_Inc(Stock_Unit, Recurinvoice.Cust, Recurinvoice.Branch, 1, 1)

            Else

                unitprice_exc = .getPrice_Exc(Stock_Unit, Recurinvoice.Cust, Recurinvoice.Branch, 1, 1)
            End If
            discount_perc = .getLineDiscount(Stock_Unit, 1, Recurinvoice.Cust, Recurinvoice.Branch)
        End With


    End Sub

    ''' <summary>
    ''' Keeps the exclusive and inclusive prices in step through the tax type, then recomputes the
    ''' totals; with no tax type, only Calc runs.
    ''' </summary>
    Private Sub Inv_Recur_Invoice_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If is_grouper = True Then Return

        If vattypeno IsNot Nothing Then

            loadVattype(False, False)

            If e.PropertyName = "unitprice_inc" Then
                ' Events are suspended while the paired price is written, so the write does not
                ' re-enter this handler and convert back.
                SuspendPropertyChangeEvent()
                unitprice_exc = Utils.SmartRoundPreferRoundNumber(Vattype.ExclusiveFromInclusive(unitprice_inc, False, 3), 6)
                ResumePropertyChangeEvent()
            ElseIf e.PropertyName = "unitprice_exc" Or e.PropertyName = "vattypeno" Then
                SuspendPropertyChangeEvent()
                unitprice_inc = Utils.SmartRoundPreferRoundNumber(Vattype.InclusiveFromExclusive(unitprice_exc, False, 3), 6)
                ResumePropertyChangeEvent()
            End If
        End If

        Call Calc()

    End Sub

    Public Sub setParent(ob As Inv_Recur_Invoice) Implements IDetailObject(Of Inv_Recur_Invoice).setParent
        setRecurinvoice(ob)
    End Sub
    Public Shadows ReadOnly Property Weight As Decimal
        Get
            ' Lines without a stock item weigh 0.
            If stockno Is Nothing Then Return 0
            Call loadStock(False, False)
            Return Stock.mass_kg
        End Get
    End Property
    Public ReadOnly Property WeightExt As Decimal
        Get
            ' For example, 2.5 kg times quantity 4 gives 10 kg.
            Return Weight * quantity
        End Get
    End Property
End Class
End Namespace
