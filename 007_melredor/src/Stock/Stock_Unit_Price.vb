' Holds the ten price levels of one stock unit, each kept as a VAT-inclusive and VAT-exclusive
' pair, and works out the price a given customer pays. A level is either fixed or derived from a
' markup on cost. The property-changed handler keeps each inc/exc pair in step, and UpdatePrices
' recomputes the whole set in one pass. VAT conversion goes through the linked stock item's sales
' VAT record, followed by rounding rules read from configuration. Bulk writes are wrapped in
' SuspendPropertyChangeEvent and ResumePropertyChangeEvent so the handler does not convert each
' value back. The class also converts quantities between units, markups to margins and base-10
' discounts, and local IDs to transport IDs.
Imports melredor.DD.Stock


Namespace Stock


''' <summary>
''' Pricing logic over the inherited data class of the same name, which supplies the pr1..pr10,
''' markup1..markup10, special and key fields used throughout, plus transport support for moving a
''' unit between databases.
''' </summary>
Public Class Stock_Unit_Price
    Inherits DD.Stock.Stock_Unit_Price
    Implements IDetailObject(Of Stmaster)
    Implements ITransportable
    Implements ITransportableDictionary

    ''' <summary>
    ''' Values stored in pricetype. The code below compares pricetype against the literals "F" and
    ''' "M" rather than these names, so a change to either must be made in both places.
    ''' </summary>
    Public Const Fixed As String = "F"
    Public Const MarkupOnCost As String = "M"
    ''' <summary>
    ''' Values for inc_or_exc, naming which side of a fixed price pair is the master that the other
    ''' side is computed from.
    ''' </summary>
    Public Const Inclusive As String = "I"
    Public Const Exclusive As String = "E"

    ''' <summary>
    ''' Values for special_restriction: "A" lets a special apply only when a customer is given, "C"
    ''' only when none is given. PriceForCustomer_inc and PriceForCustomer_exc test the same letters
    ''' literally.
    ''' </summary>
    Public Const SpecialRestrictionAccount As String = "A"
    Public Const SpecialRestrictionCash As String = "C"

    ''' <summary>
    ''' When True, CostPrice calls the stock item's CostForPrice with a second argument of False
    ''' instead of the one-argument form.
    ''' </summary>
    Public __fastCostPrice As Boolean = False

    ' inc
    Function GetPriceInclByLevel(ByVal PriceLevel As Integer) As Decimal
        ' Levels outside 1 to 10 fall through the Select and return 0.
        Dim ret As Decimal = 0
        Select Case PriceLevel
            Case 1 : ret = pr1_inc
            Case 2 : ret = pr2_inc
            Case 3 : ret = pr3_inc
            Case 4 : ret = pr4_inc
            Case 5 : ret = pr5_inc
            Case 6 : ret = pr6_inc
            Case 7 : ret = pr7_inc
            Case 8 : ret = pr8_inc
            Case 9 : ret = pr9_inc
            Case 10 : ret = pr10_inc
        End Select
        Return ret
    End Function 'GetPriceInclByLevel
    ''' <summary>
    ''' Writes one inclusive level; a level outside 1 to 10 is ignored without error.
    ''' </summary>
    Sub SetPriceInclByLevel(ByVal PriceLevel As Integer, ByVal value As Decimal)
        Select Case PriceLevel
            Case 1 : pr1_inc = value
            Case 2 : pr2_inc = value
            Case 3 : pr3_inc = value
            Case 4 : pr4_inc = value
            Case 5 : pr5_inc = value
            Case 6 : pr6_inc = value
            Case 7 : pr7_inc = value
            Case 8 : pr8_inc = value
            Case 9 : pr9_inc = value
            Case 10 : pr10_inc = value
        End Select
    End Sub

    ' exc
    Function GetPriceExclByLevel(ByVal PriceLevel As Integer) As Decimal
        ' Mirror of the inclusive getter; out-of-range levels give 0.
        Dim ret As Decimal = 0
        Select Case PriceLevel
            Case 1 : ret = pr1_exc
            Case 2 : ret = pr2_exc
            Case 3 : ret = pr3_exc
            Case 4 : ret = pr4_exc
            Case 5 : ret = pr5_exc
            Case 6 : ret = pr6_exc
            Case 7 : ret = pr7_exc
            Case 8 : ret = pr8_exc
            Case 9 : ret = pr9_exc
            Case 10 : ret = pr10_exc
        End Select
        Return ret
    End Function 'GetPriceExclByLevel
    ''' <summary>
    ''' Out-of-range levels leave every exclusive price unchanged.
    ''' </summary>
    Sub SetPriceExclByLevel(ByVal PriceLevel As Integer, ByVal value As Decimal)
        Select Case PriceLevel
            Case 1 : pr1_exc = value
            Case 2 : pr2_exc = value
            Case 3 : pr3_exc = value
            Case 4 : pr4_exc = value
            Case 5 : pr5_exc = value
            Case 6 : pr6_exc = value
            Case 7 : pr7_exc = value
            Case 8 : pr8_exc = value
            Case 9 : pr9_exc = value
            Case 10 : pr10_exc = value
        End Select
    End Sub

    Public Overridable ReadOnly Property SpecialActive() As Boolean
        Get
            ' True when either the level-one or the level-two special window includes today.
            Return SpecialL1Active() Or SpecialL2Active()
        End Get
    End Property

    ''' <summary>
    ''' Both dates must be set, and the window is inclusive at both ends against DateTime.Now.Date,
    ''' so a special running from the 1st to the 3rd is active on all three days.
    ''' </summary>
    Public Function SpecialL1Active() As Boolean
        If Me.special_begin Is Nothing Then Return False
        If Me.special_end Is Nothing Then Return False
        If ((DateTime.Now.Date >= Me.special_begin) And (DateTime.Now.Date <= Me.special_end)) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Same test for the second special window; a missing begin or end date disables it.
    ''' </summary>
    Public Function SpecialL2Active() As Boolean
        If Me.special_l2_begin Is Nothing Then Return False
        If Me.special_l2_end Is Nothing Then Return False
        If ((DateTime.Now.Date >= Me.special_l2_begin) And (DateTime.Now.Date <= Me.special_l2_end)) Then Return True
        Return False
    End Function

 
    ' inc
    Public Overridable Function PriceForCustomer_inc(ByRef customer As melredor.Customer.Dbmaster, ByRef branch As Common.C_Branches, ByVal qty As Decimal) As Decimal
        ' The result is built in stages: a base price from the customer's pricing type (or the
        ' branch level when there is no customer), then a service-contract deduction, then a
        ' price-contract override, and finally a special that can only lower the price. For
        ' example, a level-3 customer with pr3_inc 120 and a stock-group included amount of 20
        ' gets 100. An active unrestricted special of 90 would then give 90 when specials are not
        ' configured as discounts.
        Dim ret As Decimal = 0.0

        If (customer Is Nothing) Then
            ' if customer has not been selected then we are selling at the highest price established for the item.
            If (branch Is Nothing) OrElse (branch.pricelevel = 0) Then
                ret = pr10_inc
            Else
                ret = GetPriceInclByLevel(branch.pricelevel)
            End If
        Else
            ' walk-in customer does not really have a price
            ' the customer record must be initialised with a default price in mind
            ' so we've selected the customer that we use
            If customer.pricing_type = melredor.Customer.CustomerPricingTypes.MarkupOnMaxCost Then
                ' Markup customers are priced from the stock item's maximum cost plus the
                ' customer's own markup. DoRules is False, so the value is the unrounded inclusive
                ' figure plus fixed_surcharge_incl.
                Dim mcost As Decimal = Stock.MaxCostForPrice(Me)
                ret = CalcPriceIncMarkupOnCost(mcost, customer.pricing_markup, False)
            ElseIf customer.pricing_type = melredor.Customer.CustomerPricingTypes.BranchPriceLevel Then
                ' if customer has not been selected then we are selling at the highest price established for the item.
                If (branch Is Nothing) OrElse (branch.pricelevel = 0) Then
                    ret = pr10_inc
                Else
                    ret = GetPriceInclByLevel(branch.pricelevel)
                End If
            ElseIf customer.pricing_type = melredor.Customer.CustomerPricingTypes.CostPrice Then
                ' Cost-price customers pay the stock cost converted to inclusive with IncFromEx's
                ' default rounding. The early Return means service contracts, price contracts and
                ' specials never touch this price.
                Dim cost As Decimal = Stock.CostForValue(Me, Nothing)
                ret = IncFromEx(cost)
                Return ret
            Else
                ' Remaining pricing types use the customer's own level. A level outside 1 to 10
                ' behaves like having no customer and uses the branch level or level 10.
                If customer.pricelevel = 1 Then
                    ret = pr1_inc
                ElseIf customer.pricelevel = 2 Then
                    ret = pr2_inc
                ElseIf customer.pricelevel = 3 Then
                    ret = pr3_inc
                ElseIf customer.pricelevel = 4 Then
                    ret = pr4_inc
                ElseIf customer.pricelevel = 5 Then
                    ret = pr5_inc
                ElseIf customer.pricelevel = 6 Then
                    ret = pr6_inc
                ElseIf customer.pricelevel = 7 Then
                    ret = pr7_inc
                ElseIf customer.pricelevel = 8 Then
                    ret = pr8_inc
                ElseIf customer.pricelevel = 9 Then
                    ret = pr9_inc
                ElseIf customer.pricelevel = 10 Then
                    ret = pr10_inc
                Else
                    ' if customer has not been selected then we are selling at the highest price established for the item.
                    If (branch Is Nothing) OrElse (branch.pricelevel = 0) Then
                        ret = pr10_inc
                    Else
                        ret = GetPriceInclByLevel(branch.pricelevel)
                    End If
                End If
            End If

            ' A service contract covering the item's stock group subtracts its per-item included
            ' amount from the inclusive price, floored at zero: 30 off a price of 25 gives 0.
            If customer.servicecontractno.HasValue Then
                Dim stg As melredor.Customer.Db_Srvce_Contract_Stockgroup
                ' The lookup key is the customer's service contract number together with the stock
                ' item's group number.
                stg = melredor.Customer.Db_Srvce_Contract_Stockgroup.Find(Stock._ddx, customer.servicecontractno, Stock.groupno)
                If Not stg Is Nothing Then
                    ret -= stg.peritem_included_amount
                    If ret < 0 Then ret = 0
                End If
            End If
            ' A price-contract line for this stock number replaces the price outright, discarding
            ' any service-contract deduction made above.
            If customer.pricecontractno.HasValue Then
                Dim cld As melredor.Customer.Db_Price_Contract_Detail
                cld = melredor.Customer.Db_Price_Contract_Detail.Find(_ddx, customer.pricecontractno, stockno)
                If Not cld Is Nothing Then
                    ret = cld.unitprice_inc
                End If
            End If
        End If

        ' With this config flag on (default True), the special condition below is never met, so
        ' this method returns the price unchanged by any special.
        Dim asdiscount As Boolean = _ddx.Config.getConfigBool("stock.pricing.special.asdiscountperc", True)
        ' The restriction decides who may get the special: none means everyone, "C" only when
        ' there is no customer, "A" only when there is one. Any other letter means no one.
        Dim special As UtilPricing.GenericSpecial = UtilPricing.GetSpecial(_ddx, Me, branch)
        Dim applies As Boolean = False
        If (special.special_restriction Is Nothing) Then
            applies = True
        ElseIf (special.special_restriction = "C") AndAlso (customer Is Nothing) Then
            applies = True
        ElseIf (special.special_restriction = "A") AndAlso (Not customer Is Nothing) Then
            applies = True
        End If
        If applies Then
            ' The special only lowers the price: an active special of 90 replaces 100, but a
            ' special of 110 is ignored.
            If special.special_active And Not asdiscount And (special.special_inc < ret) Then
                ret = special.special_inc
            End If
        End If

        Return ret
    End Function

    ' exc
    Public Overridable Function PriceForCustomer_exc(ByRef customer As melredor.Customer.Dbmaster, ByRef branch As Common.C_Branches, ByVal qty As Decimal) As Decimal
        ' Exclusive counterpart of PriceForCustomer_inc with the same stages and fallbacks,
        ' reading the _exc fields. The two methods have to be kept in step when either changes.
        Dim ret As Decimal = 0.0
        If (customer Is Nothing) Then

            ' if customer has not been selected then we are selling at the highest price established for the item.
            If (branch Is Nothing) OrElse (branch.pricelevel = 0) Then
                ret = pr10_exc
            Else
                ret = GetPriceExclByLevel(branch.pricelevel)
            End If
        Else
            ' walk-in customer does not really have a price
            ' the customer record must be initialised with a default price in mind
            ' so we've selected the customer that we use
            If customer.pricing_type = melredor.Customer.CustomerPricingTypes.MarkupOnMaxCost Then
                Dim mcost As Decimal = Stock.MaxCostForPrice(Me)
                ' CalcPriceExcMarkupOnCost computes the inclusive figure first and converts it
                ' back, so the fixed inclusive surcharge is carried into this exclusive price too.
                ret = CalcPriceExcMarkupOnCost(mcost, customer.pricing_markup, False)
            ElseIf customer.pricing_type = melredor.Customer.CustomerPricingTypes.BranchPriceLevel Then

                ' if customer has not been selected then we are selling at the highest price established for the item.
                If (branch Is Nothing) OrElse (branch.pricelevel = 0) Then
                    ret = pr10_exc
                Else
                    ret = GetPriceExclByLevel(branch.pricelevel)
                End If

            ElseIf customer.pricing_type = melredor.Customer.CustomerPricingTypes.CostPrice Then
                ' Cost-price customers get the raw cost as the exclusive price, with no VAT
                ' conversion or rounding, and skip contracts and specials.
                Dim cost As Decimal = Stock.CostForValue(Me, Nothing)
                ret = cost
                Return ret
            Else
                If customer.pricelevel = 1 Then
                    ret = pr1_exc
                ElseIf customer.pricelevel = 2 Then
                    ret = pr2_exc
                ElseIf customer.pricelevel = 3 Then
                    ret = pr3_exc
                ElseIf customer.pricelevel = 4 Then
                    ret = pr4_exc
                ElseIf customer.pricelevel = 5 Then
                    ret = pr5_exc
                ElseIf customer.pricelevel = 6 Then
                    ret = pr6_exc
                ElseIf customer.pricelevel = 7 Then
                    ret = pr7_exc
                ElseIf customer.pricelevel = 8 Then
                    ret = pr8_exc
                ElseIf customer.pricelevel = 9 Then
                    ret = pr9_exc
                ElseIf customer.pricelevel = 10 Then
                    ret = pr10_exc
                Else

                    ' if customer has not been selected then we are selling at the highest price established for the item.
                    If (branch Is Nothing) OrElse (branch.pricelevel = 0) Then
                        ret = pr10_exc
                    Else
                        ret = GetPriceExclByLevel(branch.pricelevel)
                    End If

                End If
            End If

            If customer.servicecontractno.HasValue Then
                Dim stg As melredor.Customer.Db_Srvce_Contract_Stockgroup
                stg = melredor.Customer.Db_Srvce_Contract_Stockgroup.Find(Stock._ddx, customer.servicecontractno, Stock.groupno)
                If Not stg Is Nothing Then
                    ' The included amount is held inclusive, so ExFromInc converts it before
                    ' subtracting. If VAT turns 115 inclusive into 100 exclusive, an exclusive
                    ' price of 100 drops to 0.
                    ret -= ExFromInc(stg.peritem_included_amount)
                    If ret < 0 Then ret = 0
                End If
            End If
            If customer.pricecontractno.HasValue Then
                Dim cld As melredor.Customer.Db_Price_Contract_Detail
                cld = melredor.Customer.Db_Price_Contract_Detail.Find(_ddx, customer.pricecontractno, stockno)
                If Not cld Is Nothing Then
                    ' The contract's exclusive unit price replaces whatever was computed above.
                    ret = cld.unitprice_exc
                End If
            End If
        End If

        Dim asdiscount As Boolean = _ddx.Config.getConfigBool("stock.pricing.special.asdiscountperc", True)
        Dim special As UtilPricing.GenericSpecial = UtilPricing.GetSpecial(_ddx, Me, branch)
        Dim applies As Boolean = False
        If (special.special_restriction Is Nothing) Then
            applies = True
        ElseIf (special.special_restriction = "C") AndAlso (customer Is Nothing) Then
            applies = True
        ElseIf (special.special_restriction = "A") AndAlso (Not customer Is Nothing) Then
            applies = True
        End If
        If applies Then
            ' Same restriction and lower-only rule as the inclusive version, applied to the
            ' exclusive special price.
            If special.special_active And Not asdiscount And (special.special_exc < ret) Then
                ret = special.special_exc
            End If
        End If

        Return ret
    End Function

    Public Overrides Property unit_quantity As Decimal
        Get
            Return MyBase.unit_quantity
        End Get
        Set(value As Decimal)
            ' The quantity has to stay positive because convertFromQtyTo divides by it. Zero or a
            ' negative value is stored as 1, and a change for "unit_quantity" is raised
            ' explicitly.
            If value <= 0 Then
                value = 1
                MyBase.unit_quantity = value
                PropertyHasChanged("unit_quantity")
            Else
                MyBase.unit_quantity = value
            End If
        End Set
    End Property

 
    ''' <summary>
    ''' Keeps each price pair consistent after a property change. It converts the edited side into
    ''' the other, rebuilds markup-based prices when their inputs change, and refreshes fixed-price
    ''' markups last. Each conversion is wrapped in Suspend/Resume so the write to the opposite
    ''' field does not start another round.
    ''' </summary>
    Private Sub Stock_Unit_Price_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

        ' enable/disable flags
        ' This prevents recursive property events
        ' inc
        If e.PropertyName = "priceno" Then Exit Sub
        ' Key-field changes, and purorder_rounding below, exit before any conversion or markup
        ' refresh.
        If e.PropertyName = "stock" Then Exit Sub
        ' For fixed prices with exclusive as master, a change to an inclusive level is ignored so
        ' it cannot overwrite the master side. The test is a substring match, so any property name
        ' containing both "pr" and "_inc" is skipped.
        If e.PropertyName.Contains("pr") And e.PropertyName.Contains("_inc") And Me.pricetype = "F" And Me.inc_or_exc = "E" Then
            ' this property has almost certainly come from a background update.
            ' In this case we have to go 'inc to exc' rather than 'exc to inc'
            Exit Sub
        End If
        ' The same guard the other way: with inclusive as master, changes to an exclusive level
        ' are left alone.
        If e.PropertyName.Contains("pr") And e.PropertyName.Contains("_exc") And Me.pricetype = "F" And Me.inc_or_exc = "I" Then
            ' this property has almost certainly come from a background update.
            ' In this case we have to go 'exc to inc' rather than 'inv to exc'
            Exit Sub
        End If
        If e.PropertyName = "purorder_rounding" Then Exit Sub

        ' Special prices are paired by plain VAT conversion, without the threshold rounding rules
        ' used for the price levels.
        If (e.PropertyName = "special_inc") Then
            SuspendPropertyChangeEvent()
            Me.special_exc = ExFromInc(Me.special_inc)
            ResumePropertyChangeEvent()
        End If

        If (e.PropertyName = "special_exc") Then
            SuspendPropertyChangeEvent()
            Me.special_inc = IncFromEx(Me.special_exc)
            ResumePropertyChangeEvent()
        End If

        ' Level prices are converted through CalcPriceExcFromInc and CalcPriceIncFromExc, which
        ' apply VAT and then the rounding rules.
        If (e.PropertyName = "pr1_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr1_exc = CalcPriceExcFromInc(Me.pr1_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr1_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr1_inc = CalcPriceIncFromExc(Me.pr1_exc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr2_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr2_exc = CalcPriceExcFromInc(Me.pr2_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr2_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr2_inc = CalcPriceIncFromExc(Me.pr2_exc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr3_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr3_exc = CalcPriceExcFromInc(Me.pr3_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr3_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr3_inc = CalcPriceIncFromExc(Me.pr3_exc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr4_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr4_exc = CalcPriceExcFromInc(Me.pr4_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr4_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr4_inc = CalcPriceIncFromExc(Me.pr4_exc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr5_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr5_exc = CalcPriceExcFromInc(Me.pr5_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr5_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr5_inc = CalcPriceIncFromExc(Me.pr5_exc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr6_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr6_exc = CalcPriceExcFromInc(Me.pr6_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr6_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr6_inc = CalcPriceIncFromExc(Me.pr6_exc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr7_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr7_exc = CalcPriceExcFromInc(Me.pr7_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr7_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr7_inc = CalcPriceIncFromExc(Me.pr7_exc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr8_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr8_exc = CalcPriceExcFromInc(Me.pr8_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr8_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr8_inc = CalcPriceIncFromExc(Me.pr8_exc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr9_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr9_exc = CalcPriceExcFromInc(Me.pr9_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr9_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr9_inc = CalcPriceIncFromExc(Me.pr9_exc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr10_inc") Then
            SuspendPropertyChangeEvent()
            Me.pr10_exc = CalcPriceExcFromInc(Me.pr10_inc)
            ResumePropertyChangeEvent()
        End If
        If (e.PropertyName = "pr10_exc") Then
            SuspendPropertyChangeEvent()
            Me.pr10_inc = CalcPriceIncFromExc(Me.pr10_exc)
            ResumePropertyChangeEvent()
        End If

        If (Me.stockno.HasValue) Then
            Call Me.loadStock(False)
            ' Markup-type prices are rebuilt from cost when a markup, the unit quantity or the
            ' fixed surcharge changes. Items priced by stock group skip this step.
            If Me.Stock.use_group_pricing = False Then
                If (Me.pricetype = "M") And (e.PropertyName.ToLowerInvariant.Contains("markup") Or (e.PropertyName = "unit_quantity") Or (e.PropertyName = "fixed_surcharge_incl")) Then
                    UpdatePrices()
                End If
            End If
        End If
        ' Runs after every change that gets this far, so fixed-price markups follow the current
        ' exclusive prices and cost.
        UpdateFixedMarkups()
    End Sub

    ''' <summary>
    ''' Derives markup1..markup10 from the fixed exclusive prices and cost. With cost 80 and pr1_exc
    ''' 100, markup1 is (100-80)/80*100 = 25.00. It acts only for fixed-price units that have a
    ''' stock number.
    ''' </summary>
    Private Sub UpdateFixedMarkups()
        ' this needs to be called every time we look at a fixed price market
        ' or in the setters for these markups...

        ' calculate the markups, since the database does not store these
        If (Me.pricetype = "F") And (Me.stockno.HasValue) Then

            Dim cost As Decimal = CostPrice
            ' A zero cost would divide by zero, so every markup is set to 100 instead.
            If (cost = 0) Then
                markup1 = 100
                markup2 = 100
                markup3 = 100
                markup4 = 100
                markup5 = 100
                markup6 = 100
                markup7 = 100
                markup8 = 100
                markup9 = 100
                markup10 = 100
                Exit Sub
            End If

            ' Each markup is capped at the value Main.MaxValuePrecisionScale gives for precision
            ' 10 and scale 4, so a very small cost cannot push a markup past that limit.
            Dim maxvalue As Decimal = Main.MaxValuePrecisionScale(10, 4)

            markup1 = Math.Min(maxvalue, Math.Round((((Me.pr1_exc - cost) / cost) * 100), 2))
            markup2 = Math.Min(maxvalue, Math.Round((((Me.pr2_exc - cost) / cost) * 100), 2))
            markup3 = Math.Min(maxvalue, Math.Round((((Me.pr3_exc - cost) / cost) * 100), 2))
            markup4 = Math.Min(maxvalue, Math.Round((((Me.pr4_exc - cost) / cost) * 100), 2))
            markup5 = Math.Min(maxvalue, Math.Round((((Me.pr5_exc - cost) / cost) * 100), 2))
            markup6 = Math.Min(maxvalue, Math.Round((((Me.pr6_exc - cost) / cost) * 100), 2))
            markup7 = Math.Min(maxvalue, Math.Round((((Me.pr7_exc - cost) / cost) * 100), 2))
            markup8 = Math.Min(maxvalue, Math.Round((((Me.pr8_exc - cost) / cost) * 100), 2))
            markup9 = Math.Min(maxvalue, Math.Round((((Me.pr9_exc - cost) / cost) * 100), 2))
            markup10 = Math.Min(maxvalue, Math.Round((((Me.pr10_exc - cost) / cost) * 100), 2))

        End If
    End Sub

    Overridable Sub CostPriceUpdate()
        ' The handler finds no conversion or markup trigger in "costprice", so its only effect is
        ' the fixed-markup refresh.
        PropertyHasChanged("costprice")
    End Sub

    Overridable ReadOnly Property CostPrice() As Decimal
        Get
            ' Returns 0 when no stock item is linked; otherwise it loads the stock item and asks
            ' it for the cost used in pricing.
            If (Me.stockno Is Nothing) Then Return 0

            Call Me.loadStock(0)

            If (__fastCostPrice) Then
                Return Me.Stock.CostForPrice(Me, False)
            Else
                Return Me.Stock.CostForPrice(Me)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Converts exclusive to inclusive through the stock item's sales VAT. With no stock number or
    ''' no sales VAT, the input is returned unchanged and unrounded.
    ''' </summary>
    Function IncFromEx(ByVal d As Decimal, Optional ByVal dorounding As Boolean = True) As Decimal
        Dim ret As Decimal
        If (Me.stockno.HasValue) Then
            Call Me.loadStock(0)
            If (Me.Stock.vatnosales.HasValue) Then
                Call Me.Stock.loadVatsales()
                ret = Me.Stock.Vatsales.InclusiveFromExclusive(d, dorounding)
                ' Results under 0.1 are rounded up to whole cents: 0.0412 becomes
                ' Ceiling(4.12)/100 = 0.05.
                If Convert.ToDouble(ret) < 0.1 Then
                    ' The following change is fix for small inclusive values (bug 0052877)
                    ' It is currently only for these lower values becaounse of a possile effect on UOM items.
                    ' If a client has issues we should to review this change to check if extended to all cases.
                    ' (Adjust to 2 decimals for small prices all others are handled by rounding rules)
                    ' Remove this adjustment if we decide any inclusive price adjustment should have
                    ' money precision.
                    ret = Math.Ceiling(ret * 100) / 100
                End If
                ' The cent ceiling above applies even when dorounding is False. Only this step and
                ' the flag passed to the VAT record depend on it.
                If (dorounding) Then ret = AppCore.Utils.SmartRoundPreferRoundNumber(ret)
                Return ret
            End If
            Return d
        End If
        Return d
    End Function 'IncFromEx

    ''' <summary>
    ''' Inverse of IncFromEx. VAT is removed through the sales VAT record, then
    ''' SmartRoundPreferRoundNumber rounds to deca decimals (2 by default). A missing stock item or
    ''' VAT returns the input.
    ''' </summary>
    Function ExFromInc(ByVal d As Decimal, Optional ByVal deca As Integer = 2) As Decimal
        Dim ret As Decimal
        If (Me.stockno.HasValue) Then
            Call Me.loadStock(0)
            If (Me.Stock.vatnosales.HasValue) Then
                Call Me.Stock.loadVatsales()
                ret = Me.Stock.Vatsales.ExclusiveFromInclusive(d, Nothing, 3)
                ret = AppCore.Utils.SmartRoundPreferRoundNumber(ret, deca)
                Return ret
            End If
            Return d
        End If
        Return d
    End Function 'ExFromInc

    ''' <summary>
    ''' Applies the configured price rounding rules. The first rule, in ascending threshold order,
    ''' whose match accepts the price rounds it, and the loop stops. When no rule matches, including
    ''' when none are configured, the default smart rounding is used.
    ''' </summary>
    Shared Public Function RoundingRules(ddx As MelreDorContext, price As Decimal) As Decimal
        ' rounding rules from ddx settings
        ' must use the "highest" rule that is appropriate to the price, starting at threshold 0, up to the highest

        Dim rules As List(Of PriceRoundingRule) = PriceRoundingRule.FromSettings(ddx)
        ' Sorting makes lower thresholds get tested before higher ones, whatever order the
        ' settings return.
        rules = (From co In rules Order By co.threshold).ToList

        ' find the rounding rule appropriate to this price.
        ' run through all, rule will be applied if found
        Dim found As Boolean = True
        For Each rule As PriceRoundingRule In rules
            If (rule.match(price)) Then
                ' round and break
                price = rule.doround(price)
                found = False
                Exit For
            End If
        Next
        If (found) Then ' use the default 
            price = AppCore.Utils.SmartRoundPreferRoundNumber(price)
        End If

        Return price
    End Function

    Function RoundingRules(ByVal price As Decimal) As Decimal
        ' Instance shortcut that uses this unit's own context.
        Return RoundingRules(_ddx, price)
    End Function

    Function RoundingRulesInc(ByVal priceinc As Decimal) As Decimal
        ' rounding rules from ddx settings
        ' must use the "highest" rule that is appropriate to the price, starting at threshold 0, up to the highest

        Return RoundingRules(priceinc)

    End Function

    ''' <summary>
    ''' VAT first, then the rounding rules. IncFromEx has already applied its default rounding, so
    ''' the rules see an already rounded inclusive value.
    ''' </summary>
    Function CalcPriceIncFromExc(ByVal priceexc As Decimal) As Decimal
        Dim calcinc As Decimal = IncFromEx(priceexc)
        calcinc = RoundingRulesInc(calcinc)
        Return calcinc
    End Function

    Function CalcPriceExcFromInc(ByVal priceinc As Decimal) As Decimal
        ' Exclusive counterpart: remove VAT to two decimals, then round as RoundingRulesExc
        ' chooses.
        Dim calcexc As Decimal = ExFromInc(priceinc)
        calcexc = RoundingRulesExc(calcexc)
        Return calcexc

    End Function

    Function RoundingRulesExc(ByVal priceexc As Decimal) As Decimal
        ' calculate in inclusive terms and return as exclusive terms

        ' but only if exc is not rounded, otherwise we lose the significance of exc rounding rules.


        If _ddx.Config.getConfigBool("stock.pricing.rounding.roundexcl", True) Then
            Return RoundingRulesInc(priceexc)
        Else
            Return AppCore.Utils.SmartRoundPreferRoundNumber(priceexc)
        End If
    End Function

 
    ''' <summary>
    ''' The exclusive markup price is derived from the inclusive one, not straight from cost. Cost
    ''' 80 at markup 25 gives 100 exclusive, which becomes an inclusive price plus surcharge and is
    ''' then converted back with ExFromInc. With a nonzero surcharge, the result therefore differs
    ''' from cost plus markup.
    ''' </summary>
    Function CalcPriceExcMarkupOnCost(ByVal cost As Decimal, ByVal markup As Decimal, Optional ByVal DoRules As Boolean = True) As Decimal
        Dim calcinc As Decimal
        Dim calcexc As Decimal
        calcinc = CalcPriceIncMarkupOnCost(cost, markup, DoRules)
        calcexc = ExFromInc(calcinc)
        If DoRules Then
            Return RoundingRulesExc(calcexc)
        Else
            Return calcexc
        End If
    End Function
    Function CalcPriceIncMarkupOnCost(ByVal cost As Decimal, ByVal markup As Decimal, Optional ByVal DoRules As Boolean = True) As Decimal
        ' Cost 80 at markup 25 gives 80*125/100 = 100 exclusive.
        Dim calcexc As Decimal = (cost * (100 + markup)) / 100
        ' Nothing passed for dorounding becomes False, so only the cent ceiling for tiny values
        ' applies before the surcharge is added and the rules run.
        Dim calcinc As Decimal = IncFromEx(calcexc, Nothing)
        calcinc = calcinc + fixed_surcharge_incl
        If DoRules Then
            Return RoundingRulesInc(calcinc)
        Else
            Return calcinc
        End If
    End Function
    ''' <summary>
    ''' Writes one level from a markup on the current cost, computing each side independently from
    ''' cost. Events are suspended so the handler does not reconvert either side.
    ''' </summary>
    Sub SetFixedPriceToMarkupOnCost(ByVal pricelevel As Integer, ByVal markup As Decimal)
        Me.SuspendPropertyChangeEvent()
        SetPriceExclByLevel(pricelevel, CalcPriceExcMarkupOnCost(CostPrice, markup))
        SetPriceInclByLevel(pricelevel, CalcPriceIncMarkupOnCost(CostPrice, markup))
        Me.ResumePropertyChangeEvent()
    End Sub
    ''' <summary>
    ''' Recomputes all ten levels. Group-priced items are first switched to markup pricing with
    ''' markups taken from their stock group. Markup units then compute both sides from cost. Fixed
    ''' units recompute the non-master side from the master side chosen by inc_or_exc.
    ''' </summary>
    Overridable Sub UpdatePrices()

        If stockno.HasValue Then
            loadStock(0)
            If Me.Stock.use_group_pricing Then
                ' If group pricing is on but the item has no group, pricetype and markups are left
                ' as they were.
                If (Me.Stock.groupno.HasValue) Then
                    Me.Stock.loadGroup()
                    Dim group As Stgroups = Me.Stock.Group
                    ' Group pricing forces markup pricing, so fixed prices on such items are
                    ' replaced on every call.
                    pricetype = "M"
                    getFromStockGroup(group)
                End If
            End If
        End If


        ' Read once so all twenty levels use the same cost.
        Dim Cost As Decimal = Me.CostPrice

        If pricetype = "M" Then
            ' all prices are calculated and set on exclusive basis, since values are
            ' transported globally, and since inclusive vat calculation is always forced
            ' to be exc, anyway. The exc and inc vat both are handled by CalcPriceXXX
            Me.SuspendPropertyChangeEvent()

            Me.pr1_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup1)
            Me.pr2_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup2)
            Me.pr3_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup3)
            Me.pr4_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup4)
            Me.pr5_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup5)
            Me.pr6_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup6)
            Me.pr7_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup7)
            Me.pr8_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup8)
            Me.pr9_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup9)
            Me.pr10_exc = CalcPriceExcMarkupOnCost(Cost, Me.markup10)

            ' The inclusive side is computed from cost on its own, not from the exclusive value
            ' just written, so it can differ from a plain VAT conversion of that value.
            Me.pr1_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup1)
            Me.pr2_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup2)
            Me.pr3_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup3)
            Me.pr4_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup4)
            Me.pr5_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup5)
            Me.pr6_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup6)
            Me.pr7_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup7)
            Me.pr8_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup8)
            Me.pr9_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup9)
            Me.pr10_inc = CalcPriceIncMarkupOnCost(Cost, Me.markup10)

            Me.ResumePropertyChangeEvent()
        ElseIf pricetype = "F" Then
            ' this type is used much more than markups i think
            ' all prices are calculated and set on exclusive basis, since values are
            ' transported globally, and since inclusive vat calculation is always forced
            ' to be exc, anyway. The exc and inc vat both are handled by CalcPriceXXX


            If Me.inc_or_exc = "I" Then
                Me.SuspendPropertyChangeEvent()
                Me.pr1_exc = CalcPriceExcFromInc(Me.pr1_inc)
                Me.pr2_exc = CalcPriceExcFromInc(Me.pr2_inc)
                Me.pr3_exc = CalcPriceExcFromInc(Me.pr3_inc)
                Me.pr4_exc = CalcPriceExcFromInc(Me.pr4_inc)
                Me.pr5_exc = CalcPriceExcFromInc(Me.pr5_inc)
                Me.pr6_exc = CalcPriceExcFromInc(Me.pr6_inc)
                Me.pr7_exc = CalcPriceExcFromInc(Me.pr7_inc)
                Me.pr8_exc = CalcPriceExcFromInc(Me.pr8_inc)
                Me.pr9_exc = CalcPriceExcFromInc(Me.pr9_inc)
                Me.pr10_exc = CalcPriceExcFromInc(Me.pr10_inc)
                Me.ResumePropertyChangeEvent()
            Else
                Me.SuspendPropertyChangeEvent()
                Me.pr1_inc = CalcPriceIncFromExc(Me.pr1_exc)
                Me.pr2_inc = CalcPriceIncFromExc(Me.pr2_exc)
                Me.pr3_inc = CalcPriceIncFromExc(Me.pr3_exc)
                Me.pr4_inc = CalcPriceIncFromExc(Me.pr4_exc)
                Me.pr5_inc = CalcPriceIncFromExc(Me.pr5_exc)
                Me.pr6_inc = CalcPriceIncFromExc(Me.pr6_exc)
                Me.pr7_inc = CalcPriceIncFromExc(Me.pr7_exc)
                Me.pr8_inc = CalcPriceIncFromExc(Me.pr8_exc)
                Me.pr9_inc = CalcPriceIncFromExc(Me.pr9_exc)
                Me.pr10_inc = CalcPriceIncFromExc(Me.pr10_exc)
                Me.ResumePropertyChangeEvent()
            End If
            ' Markups are refreshed here because the handler did not run for prices written with
            ' events suspended.
            UpdateFixedMarkups()

        End If


    End Sub

    ''' <summary>
    ''' Fills markup2..markup9 evenly between markup1 and markup10, leaving both ends untouched. The
    ''' step is (markup10 - markup1)/9, rounded by SmartRound to two places.
    ''' </summary>
    Overridable Sub SpreadMarkups()
        Dim diff As Decimal = (markup10 - markup1)
        ' are all number+0 (like 100.00 or 100.20 or 100.23)
        Dim diffcompvalue As Decimal, diffroundvalue As Integer
        diffcompvalue = Math.Truncate(diff)
        ' A whole-number spread keeps two decimals on the intermediate markups, while a spread
        ' with a fraction rounds them to whole numbers. With markup1 20 and markup10 65.5, the
        ' spread of 45.5 is not whole, so each intermediate markup is rounded to 0 decimals.
        If diffcompvalue = diff Then diffroundvalue = 2 Else diffroundvalue = 0
        Dim div As Decimal = AppCore.Utils.SmartRound(diff / 9, 2)
        markup2 = markup1 + (div * 1)
        markup3 = markup1 + (div * 2)
        markup4 = markup1 + (div * 3)
        markup5 = markup1 + (div * 4)
        markup6 = markup1 + (div * 5)
        markup7 = markup1 + (div * 6)
        markup8 = markup1 + (div * 7)
        markup9 = markup1 + (div * 8)
        ' only support for two here
        markup2 = Math.Round(markup2, diffroundvalue)
        markup3 = Math.Round(markup3, diffroundvalue)
        markup4 = Math.Round(markup4, diffroundvalue)
        markup5 = Math.Round(markup5, diffroundvalue)
        markup6 = Math.Round(markup6, diffroundvalue)
        markup7 = Math.Round(markup7, diffroundvalue)
        markup8 = Math.Round(markup8, diffroundvalue)
        markup9 = Math.Round(markup9, diffroundvalue)
        Return

    End Sub

    Overridable Sub Spread()
        ' Chooses what to interpolate by pricetype: markups for "M", prices for any other value.
        If (pricetype = "M") Then
            SpreadMarkups()
        Else
            SpreadPrices()
        End If
    End Sub

    Overridable Sub SpreadPrices()
        ' Interpolates levels 2 to 9 linearly between level 1 and level 10 on the master side.
        ' pr1_inc 10 and pr10_inc 19 give a step of 1, so pr2_inc is 11 and pr9_inc is 18. The
        ' writes are made without suspending property-change events.
        If inc_or_exc = "I" Then

            Dim diff As Decimal = (pr10_inc - pr1_inc)
            Dim div As Decimal = diff / 9
            pr2_inc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_inc + (div * 1), 2)
            pr3_inc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_inc + (div * 2), 2)
            pr4_inc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_inc + (div * 3), 2)
            pr5_inc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_inc + (div * 4), 2)
            pr6_inc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_inc + (div * 5), 2)
            pr7_inc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_inc + (div * 6), 2)
            pr8_inc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_inc + (div * 7), 2)
            pr9_inc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_inc + (div * 8), 2)

        Else

            Dim diff As Decimal = (pr10_exc - pr1_exc)
            Dim div As Decimal = diff / 9
            pr2_exc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_exc + (div * 1), 2)
            pr3_exc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_exc + (div * 2), 2)
            pr4_exc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_exc + (div * 3), 2)
            pr5_exc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_exc + (div * 4), 2)
            pr6_exc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_exc + (div * 5), 2)
            pr7_exc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_exc + (div * 6), 2)
            pr8_exc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_exc + (div * 7), 2)
            pr9_exc = AppCore.Utils.SmartRoundPreferRoundNumber(pr1_exc + (div * 8), 2)

        End If
    End Sub

    Overridable Sub getFromStockGroup(ByVal group As Stgroups)
        ' Level 1 takes the group minimum and level 10 the group maximum. The zeroes set for
        ' levels 2 to 9 are then overwritten by SpreadMarkups.
        markup1 = group.minimum_markup
        markup2 = 0
        markup3 = 0
        markup4 = 0
        markup5 = 0
        markup6 = 0
        markup7 = 0
        markup8 = 0
        markup9 = 0
        markup10 = group.maksimum_markup
        SpreadMarkups()
    End Sub

    Public Overridable Sub Init(ddx As MelreDorContext)
        ' Sets the context that config reads and pricing lookups rely on, and applies new-unit
        ' defaults from configuration.
        _ddx = ddx
        Me.pricetype = ddx.Config.getConfigStr("stock.unit.newitem.pricetype")
        Me.inc_or_exc = ddx.Config.getConfigStr("stock.unit.newitem.inc_or_exc")
        ' Goes through the overridden setter, which keeps the quantity positive.
        Me.unit_quantity = 1
        Me.visible_sales = ddx.Config.getConfigBool("stock.unit.newitem.showoninvoice")
        ' Nothing means no restriction, so a special applies to everyone in PriceForCustomer_inc
        ' and PriceForCustomer_exc.
        Me.special_restriction = Nothing
    End Sub

    ''' <summary>
    ''' Converts a quantity between units through their unit_quantity factors. Two 12-unit boxes
    ''' into a unit of quantity 1 give 2*12/1 = 24, and into 6-packs give 4. The result is rounded
    ''' to rounding_precision places, 2 by default.
    ''' </summary>
    Shared Function convertFromQtyTo(ByVal fromunit As Stock_Unit_Price, ByVal qty As Decimal, ByVal tounit As Stock_Unit_Price, Optional ByVal rounding_precision As Integer = 2) As Decimal
        Dim ret As Decimal
        ' A zero target factor returns 0 instead of dividing by zero.
        If tounit.unit_quantity = 0 Then Return 0
        ret = qty * fromunit.unit_quantity / tounit.unit_quantity
        ret = Math.Round(ret, rounding_precision)
        Return ret
    End Function 'convertFromQtyTo(

    Function ConvertAmountFrom(ByVal qty As Decimal, ByVal targetunit As Stock_Unit_Price) As Decimal
        ' Converts qty of this unit into targetunit's terms with the default two-decimal rounding.
        Return Stock_Unit_Price.convertFromQtyTo(Me, qty, targetunit)
    End Function


    Function InMainUnitTerms(ByVal qty As Decimal) As Decimal
        ' Expresses qty in the stock item's main unit, loading the stock and its main unit first.
        Call Me.loadStock()
        Call Me.Stock.loadMain_Unit()
        Return Stock_Unit_Price.convertFromQtyTo(Me, qty, Me.Stock.Main_Unit)
    End Function

    Overloads Sub setParent(ByVal ob As Stmaster) Implements IDetailObject(Of Stmaster).setParent
        ' Lets the generic detail-object plumbing attach this unit to its stock master.
        Me.setStock(ob)
    End Sub

    ''' <summary>
    ''' Finds the priceno of a stock item's unit by name, ignoring case. It returns Nothing for a
    ''' Nothing name, for no match, or for more than one match, so ambiguous names never resolve.
    ''' </summary>
    Shared Function UnitNoforName(ddx As MelreDorContext, stockno As Integer, name As String) As Integer?
        Dim ret As Integer?
        If (name Is Nothing) Then Return ret
        Dim query As New MelreDorQuery(Of melredor.Stock.Stock_Unit_Price)(ddx)
        query.AddWhere("stockno", stockno)
        query.addWhereStringInsensitive("unit_name", name)
        query.Run()
        If query.List.Count = 1 Then
            Return query.List(0).priceno
        End If
        Return Nothing
    End Function


    Public Shared Function UseInclusive(ByVal Stock_Unit As Stock_Unit_Price, ByVal taxsystem As Common.C_Tax_System, customer As melredor.Customer.Dbmaster, vatno As Integer?) As Boolean

        ' should use inc price if customer is excempt from tax
        ' ie. the customer's vat is the same as the default vat for this taxsystem
        ' or if the item is marked as EXCLUSVE already, but only if the tax system is the current system
        ' otherwise the invoice price calc breaks


        Dim _ddx As MelreDorContext = Stock_Unit._ddx
        ' Both True paths below require the given vatno to equal the tax system's default sales
        ' VAT for the item. One path needs a fixed, inclusive-master unit priced under the current
        ' tax system; the other needs the config flag stock.pricing.always_use_inclusive.
        Dim TaxSystemDefVat As Integer = Stock_Unit.Stock.VatNoForSale(taxsystem)
        ' A Nothing vatno makes this comparison Nothing, which the If statements treat as False.
        Dim customervatisdefault As Boolean? = vatno = TaxSystemDefVat
        If (Stock_Unit.pricetype = "F" And Stock_Unit.inc_or_exc = "I" And taxsystem.taxsystemno = melredor.Common.C_Tax_System.Current(_ddx).taxsystemno) AndAlso (customervatisdefault) Then Return True
        Dim exempt As Boolean? = vatno = TaxSystemDefVat
        If (_ddx.Config.getConfigBool("stock.pricing.always_use_inclusive")) = True AndAlso (exempt) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Margins are views over markups: reading converts markupN with Utils.MarkupToMargin, and
    ''' writing stores the converted markup, so no separate margin value is kept.
    ''' </summary>
    Public Property Margin10() As Decimal
        Get
            Return Utils.MarkupToMargin(markup10)
        End Get
        Set(value As Decimal)
            markup10 = Utils.MarginToMarkup(value)
        End Set
    End Property
    Public Property Margin9() As Decimal
        Get
            Return Utils.MarkupToMargin(markup9)
        End Get
        Set(value As Decimal)
            markup9 = Utils.MarginToMarkup(value)
        End Set
    End Property
    Public Property Margin8() As Decimal
        Get
            Return Utils.MarkupToMargin(markup8)
        End Get
        Set(value As Decimal)
            markup8 = Utils.MarginToMarkup(value)
        End Set
    End Property
    Public Property Margin7() As Decimal
        Get
            Return Utils.MarkupToMargin(markup7)
        End Get
        Set(value As Decimal)
            markup7 = Utils.MarginToMarkup(value)
        End Set
    End Property

    Public Property Margin6() As Decimal
        Get
            Return Utils.MarkupToMargin(markup6)
        End Get
        Set(value As Decimal)
            markup6 = Utils.MarginToMarkup(value)
        End Set
    End Property
    Public Property Margin5() As Decimal
        Get
            Return Utils.MarkupToMargin(markup5)
        End Get
        Set(value As Decimal)
            markup5 = Utils.MarginToMarkup(value)
        End Set
    End Property
    Public Property Margin4() As Decimal
        Get
            Return Utils.MarkupToMargin(markup4)
        End Get
        Set(value As Decimal)
            markup4 = Utils.MarginToMarkup(value)
        End Set
    End Property
    Public Property Margin3() As Decimal
        Get
            Return Utils.MarkupToMargin(markup3)
        End Get
        Set(value As Decimal)
            markup3 = Utils.MarginToMarkup(value)
        End Set
    End Property
    Public Property Margin2() As Decimal
        Get
            Return Utils.MarkupToMargin(markup2)
        End Get
        Set(value As Decimal)
            markup2 = Utils.MarginToMarkup(value)
        End Set
    End Property
    Public Property Margin1() As Decimal
        Get
            Return Utils.MarkupToMargin(markup1)
        End Get
        Set(value As Decimal)
            markup1 = Utils.MarginToMarkup(value)
        End Set
    End Property

    ' discounts ... markups are stored as a discount on base price '10'
    ' so if a markup is 0 then base discount will be 100 - because tell me base price = 0
    Private Function MarkupToDiscountBase10(ByVal markup As Decimal) As Decimal
        ' Expresses a markup as a percent discount off the level-10 price. With markup10 100 and
        ' markup 50, the result is (100-50)/(100+100)*100 = 25. A markup10 of -100 would divide by
        ' zero, so 0 is returned.
        If (100 + markup10) = 0 Then Return 0
        Dim ret As Decimal = (markup10 - markup) / (100 + markup10)
        ret *= 100
        ret = Math.Round(ret, 2)
        Return ret
    End Function

    Private Function DiscountBase10ToMarkup(ByVal discount As Decimal) As Decimal
        'd/100 = m10-m / (100+m10)
        'd(100+m10) = (m10-m) * 100
        ''d/100 * 100 + d/100 * m10 = (m10*100) - m*100
        '''d + m10 * d/100 = m10 - m
        'm = m10 - d - m10 * d/100
        Dim ret As Decimal = (100 + markup10) * (100 - discount) / 100 - 100
        ret = Math.Round(ret, 2)
        Return ret
    End Function

    Private Function PriceExclDiscountFromBase10(ByVal discount As Decimal) As Decimal
        ' Applies a percent discount to the exclusive level-10 price: 200 at 25 gives 150.
        Return pr10_exc * (100 - discount) / 100
    End Function

    ''' <summary>
    ''' Reading goes through the markup, which for fixed units holds the value UpdateFixedMarkups
    ''' derived. Writing to a fixed unit sets both prices of the level from pr10_exc, with inclusive
    ''' computed from exclusive. Writing to a markup unit changes only the markup.
    ''' </summary>
    Public Property BaseDiscount9() As Decimal
        Get
            Return MarkupToDiscountBase10(markup9)
        End Get
        Set(value As Decimal)
            If (Me.pricetype = "F") Then
                pr9_exc = PriceExclDiscountFromBase10(value)
                pr9_inc = CalcPriceIncFromExc(pr9_exc)
            Else
                markup9 = DiscountBase10ToMarkup(value)
            End If
        End Set
    End Property
    Public Property BaseDiscount8() As Decimal
        Get
            Return MarkupToDiscountBase10(markup8)
        End Get
        Set(value As Decimal)
            If (Me.pricetype = "F") Then
                pr8_exc = PriceExclDiscountFromBase10(value)
                pr8_inc = CalcPriceIncFromExc(pr8_exc)
            Else
                markup8 = DiscountBase10ToMarkup(value)
            End If
        End Set
    End Property
    Public Property BaseDiscount7() As Decimal
        Get
            Return MarkupToDiscountBase10(markup7)
        End Get
        Set(value As Decimal)
            If (Me.pricetype = "F") Then
                pr7_exc = PriceExclDiscountFromBase10(value)
                pr7_inc = CalcPriceIncFromExc(pr7_exc)
            Else
                markup7 = DiscountBase10ToMarkup(value)
            End If
        End Set
    End Property
    Public Property BaseDiscount6() As Decimal
        Get
            Return MarkupToDiscountBase10(markup6)
        End Get
        Set(value As Decimal)
            If (Me.pricetype = "F") Then
                pr6_exc = PriceExclDiscountFromBase10(value)
                pr6_inc = CalcPriceIncFromExc(pr6_exc)
            Else
                markup6 = DiscountBase10ToMarkup(value)
            End If
        End Set
    End Property
    Public Property BaseDiscount5() As Decimal
        Get
            Return MarkupToDiscountBase10(markup5)
        End Get
        Set(value As Decimal)
            If (Me.pricetype = "F") Then
                pr5_exc = PriceExclDiscountFromBase10(value)
                pr5_inc = CalcPriceIncFromExc(pr5_exc)
            Else
                markup5 = DiscountBase10ToMarkup(value)
            End If
        End Set
    End Property
    Public Property BaseDiscount4() As Decimal
        Get
            Return MarkupToDiscountBase10(markup4)
        End Get
        Set(value As Decimal)
            If (Me.pricetype = "F") Then
                pr4_exc = PriceExclDiscountFromBase10(value)
                pr4_inc = CalcPriceIncFromExc(pr4_exc)
            Else
                markup4 = DiscountBase10ToMarkup(value)
            End If
        End Set
    End Property
    Public Property BaseDiscount3() As Decimal
        Get
            Return MarkupToDiscountBase10(markup3)
        End Get
        Set(value As Decimal)
            If (Me.pricetype = "F") Then
                pr3_exc = PriceExclDiscountFromBase10(value)
                pr3_inc = CalcPriceIncFromExc(pr3_exc)
            Else
                markup3 = DiscountBase10ToMarkup(value)
            End If
        End Set
    End Property
    Public Property BaseDiscount2() As Decimal
        Get
            Return MarkupToDiscountBase10(markup2)
        End Get
        Set(value As Decimal)
            If (Me.pricetype = "F") Then
                pr2_exc = PriceExclDiscountFromBase10(value)
                pr2_inc = CalcPriceIncFromExc(pr2_exc)
            Else
                markup2 = DiscountBase10ToMarkup(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Level 1 follows the same pattern; a discount of 0 on a fixed unit copies pr10_exc into
    ''' pr1_exc.
    ''' </summary>
    Public Property BaseDiscount1() As Decimal
        Get
            Return MarkupToDiscountBase10(markup1)
        End Get
        Set(value As Decimal)
            If (Me.pricetype = "F") Then
                pr1_exc = PriceExclDiscountFromBase10(value)
                pr1_inc = CalcPriceIncFromExc(pr1_exc)
            Else
                markup1 = DiscountBase10ToMarkup(value)
            End If
        End Set
    End Property


    Shared Function GetItemMainPrice(ddx As MelreDorContext, stockno As Integer) As Stock_Unit_Price
        Dim qry As New MelreDorQuery(Of Stock_Unit_Price)(ddx)
        ' Selects the unit whose priceno is the stock item's MAIN_UNITNO, with the integer stock
        ' number placed into the SQL text. It returns Nothing when there is no such row.
        qry.AddCustomWhere("priceno = (select MAIN_UNITNO from stmaster where stmaster.stockno = " & stockno.ToString & " rows 1)")
        qry.Run()
        If qry.List.Count > 0 Then Return qry.List(0)
        Return Nothing
    End Function

#Region "transport global id"

    ''' <summary>
    ''' Reverses TransportID. The ID splits into the stock's transport ID and the unit name; the
    ''' stock is resolved first, then the unit is matched by stock and name. It returns Nothing when
    ''' either cannot be found and takes the first row when several match.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim ls As List(Of Object) = DDbase.TransportableIDReader(id)
        Dim code As String = ls(0)
        Dim unit_name As String = ls(1)
        ' Names longer than 10 characters are cut to 10 before the lookup.
        If unit_name.Length > 10 Then unit_name = unit_name.Substring(0, 10)
        Dim tos As New Stmaster
        Dim stockno As Object = tos.GetLocalIDByTransportID(ddx, code)
        If stockno Is Nothing Then Return Nothing
        Dim qry As New MelreDorQuery(Of Stock_Unit_Price)(ddx)
        qry.AddWhere("stockno", stockno)
        qry.AddWhere("unit_name", unit_name)
        qry.Run()
        If qry.List.Count > 0 Then Return qry.List(0).priceno
        Return Nothing
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        ' Identifies the unit across databases by its stock item's transport ID plus unit name
        ' rather than by the local priceno.
        Dim ls(1) As Object
        ls(0) = Me.Stock.TransportID
        ls(1) = Me.unit_name
        Return DDbase.TransportableIDBuilder(ls)
    End Function

#End Region

#Region "transportation"

    Public Function GetTransportableDictionary() As Generic.Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim d As Generic.Dictionary(Of String, Object) = DDbase.TransportDictionary(Of Stock_Unit_Price)(Me)
        Call Me.loadStock()
        ' Adds the stock item's transport ID under "[stock.id]" so the receiving side can relink
        ' the unit to its own local stock number.
        d.Item("[stock.id]") = Me.Stock.TransportID
        Return d
    End Function

    Public Sub LoadFromTransportableDictionary(d As Generic.Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        ' Events are suspended while fields load so the handler does not convert prices from a
        ' half-loaded record.
        Call Me.SuspendPropertyChangeEvent()

        ' common features
        Call DDbase.BaseLoadFromTransportableDictionary(Of Stock_Unit_Price)(Me, d)

        ' features specific to this class
        If d.ContainsKey("[stock.id]") Then
            Dim tos As New Stmaster
            ' The local stock number is resolved through Stmaster's transport lookup and replaces
            ' the value that came over.
            Me.stockno = tos.GetLocalIDByTransportID(_ddx, d("[stock.id]"))
        End If

        Call Me.ResumePropertyChangeEvent()
    End Sub

#End Region

    Public Function InUse(ByVal ddx As MelreDorContext) As Boolean
        ' The result is cached in _inuse after the first call, so later calls reuse it without
        ' querying, even with a different ddx.
        If _inuse IsNot Nothing Then Return _inuse
        ' Any stock detail row that references this unit's priceno counts. No row gives Nothing,
        ' which becomes 0 and so False.
        Dim ed As Integer? = ddx.getSQLvalueInt("select 1 from STDETAIL where UNITNO = @unitno rows 1", New With {.unitno = Me.priceno})
        Dim edd As Integer = ed.GetValueOrDefault(0)
        Dim ret As Boolean = edd = 1
        _inuse = ret
        Return ret
    End Function

    Private _inuse As Boolean? = Nothing

    Public Sub CheckWhileStockLastsSpecial(ddx2 As MelreDorContext)
        ' Ends a while-stock-lasts special once available stock is zero or below. The level-one
        ' dates and the flag are cleared, and the unit is saved through ddx2.
        If Me.special_while_stocklasts = True AndAlso SpecialActive AndAlso Me.Stock.stock_available <= 0 Then
            special_begin = Nothing
            special_end = Nothing
            special_while_stocklasts = False
            ddx2.Save(Me)
        End If
    End Sub
    Public Sub EndWhileStockLastsSpecial(ddx2 As MelreDorContext)
        ' Clears the same fields as CheckWhileStockLastsSpecial and saves, regardless of stock on
        ' hand.
        If Me.special_while_stocklasts = True AndAlso SpecialActive Then
            special_begin = Nothing
            special_end = Nothing
            special_while_stocklasts = False
            ddx2.Save(Me)
        End If
    End Sub

End Class

End Namespace
