''' <summary>
''' Price maths that needs no unit record: specials (branch and unit level), VAT conversions by
''' VAT number and markup on cost. The formulas are those of Stock_Unit_Price's own methods.
''' </summary>
Public NotInheritable Class UtilPricing

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The special that applies to a unit, with its prices, dates and customer restriction.
    ''' </summary>
    Public Class GenericSpecial
        Public special_active As Boolean
        Public special_exc As Decimal
        Public special_inc As Decimal
        Public special_begin As Date?
        Public special_end As Date?
        Public special_restriction As String
    End Class

    ''' <summary>
    ''' An active special of the branch wins; then the unit's own level 1 special; then its level
    ''' 2 special, a percentage off the level 10 prices. With none active, the unit's level 1
    ''' figures are returned with special_active False.
    ''' </summary>
    Public Shared Function GetSpecial(ddx As MelreDorContext, unit As Stock.Stock_Unit_Price, branch As Common.C_Branches) As GenericSpecial
        Dim r As New GenericSpecial
        If unit Is Nothing Then Return r
        If branch IsNot Nothing AndAlso unit.priceno <> 0 Then
            Dim bs = Stock.Stock_Branch_Special.Find(ddx, unit.priceno, branch.branchno, True)
            If bs IsNot Nothing AndAlso bs.IsSpecialActive Then
                r.special_active = True
                r.special_exc = bs.special_exc
                r.special_inc = bs.special_inc
                r.special_begin = bs.special_begin
                r.special_end = bs.special_end
                Return r
            End If
        End If
        r.special_restriction = unit.special_restriction
        If Not unit.SpecialL1Active AndAlso unit.SpecialL2Active Then
            Dim factor As Decimal = (100 - unit.special_l2_discount_perc) / 100
            r.special_active = True
            r.special_exc = Math.Round(unit.pr10_exc * factor, 2)
            r.special_inc = Math.Round(unit.pr10_inc * factor, 2)
            r.special_begin = unit.special_l2_begin
            r.special_end = unit.special_l2_end
            Return r
        End If
        r.special_active = unit.SpecialL1Active
        r.special_exc = unit.special_exc
        r.special_inc = unit.special_inc
        r.special_begin = unit.special_begin
        r.special_end = unit.special_end
        Return r
    End Function

    ''' <summary>
    ''' Active and allowed for this customer: restriction "C" only without a customer, "A" only
    ''' with one, no restriction always.
    ''' </summary>
    Public Shared Function IsSpecialActive(ddx As MelreDorContext, unit As Stock.Stock_Unit_Price, branch As Common.C_Branches, customer As Customer.Dbmaster) As Boolean
        Dim sp = GetSpecial(ddx, unit, branch)
        If Not sp.special_active Then Return False
        If sp.special_restriction Is Nothing Then Return True
        If sp.special_restriction = "C" Then Return customer Is Nothing
        If sp.special_restriction = "A" Then Return customer IsNot Nothing
        Return False
    End Function

    ''' <summary>
    ''' Inclusive from exclusive at the VAT rate; Nothing as VAT number returns the amount.
    ''' </summary>
    Public Shared Function IncFromEx(ddx As MelreDorContext, vatno As Integer?, amount As Decimal, Optional dorounding As Boolean = True) As Decimal
        If Not vatno.HasValue Then Return amount
        Dim ret As Decimal = ddx.LoadCached(Of Common.C_Vattable)(vatno.Value).InclusiveFromExclusive(amount, dorounding)
        ' Small inclusive values go up to the next whole cent, as Stock_Unit_Price.IncFromEx does.
        If ret < 0.1D Then ret = Math.Ceiling(ret * 100) / 100
        If dorounding Then ret = AppCore.Utils.SmartRoundPreferRoundNumber(ret)
        Return ret
    End Function

    Public Shared Function ExFromInc(ddx As MelreDorContext, vatno As Integer?, amount As Decimal, Optional decimals As Integer = 2) As Decimal
        If Not vatno.HasValue Then Return amount
        Dim ret As Decimal = ddx.LoadCached(Of Common.C_Vattable)(vatno.Value).ExclusiveFromInclusive(amount, Nothing, 3)
        Return AppCore.Utils.SmartRoundPreferRoundNumber(ret, decimals)
    End Function

    ''' <summary>
    ''' Markup of an exclusive price on cost, in percent to 2 places; 100 when cost is 0.
    ''' </summary>
    Public Shared Function CalcMarkupFromExcl(price_exc As Decimal, cost As Decimal) As Decimal
        If cost = 0 Then Return 100
        Return Math.Min(Main.MaxValuePrecisionScale(10, 4), Math.Round((price_exc - cost) / cost * 100, 2))
    End Function

    Public Shared Function CalcPriceIncFromExc(ddx As MelreDorContext, vatno As Integer?, priceexc As Decimal) As Decimal
        Return Stock.Stock_Unit_Price.RoundingRules(ddx, IncFromEx(ddx, vatno, priceexc))
    End Function

    Public Shared Function CalcPriceExcFromInc(ddx As MelreDorContext, vatno As Integer?, priceinc As Decimal) As Decimal
        Return RoundingRulesExc(ddx, ExFromInc(ddx, vatno, priceinc))
    End Function

    ''' <summary>
    ''' Cost plus markup, made inclusive and rounded by the rounding rules. For example cost 80
    ''' with markup 25 is 100 exclusive.
    ''' </summary>
    Public Shared Function CalcPriceIncMarkupOnCost(ddx As MelreDorContext, vatno As Integer?, cost As Decimal, markup As Decimal) As Decimal
        Dim calcexc As Decimal = (cost * (100 + markup)) / 100
        Return Stock.Stock_Unit_Price.RoundingRules(ddx, IncFromEx(ddx, vatno, calcexc, False))
    End Function

    ''' <summary>
    ''' The exclusive price is taken from the inclusive one, so both stay tied through VAT.
    ''' </summary>
    Public Shared Function CalcPriceExcMarkupOnCost(ddx As MelreDorContext, vatno As Integer?, cost As Decimal, markup As Decimal) As Decimal
        Dim calcinc As Decimal = CalcPriceIncMarkupOnCost(ddx, vatno, cost, markup)
        Return RoundingRulesExc(ddx, ExFromInc(ddx, vatno, calcinc))
    End Function

    Private Shared Function RoundingRulesExc(ddx As MelreDorContext, priceexc As Decimal) As Decimal
        If ddx.Config.getConfigBool("stock.pricing.rounding.roundexcl", True) Then
            Return Stock.Stock_Unit_Price.RoundingRules(ddx, priceexc)
        End If
        Return AppCore.Utils.SmartRoundPreferRoundNumber(priceexc)
    End Function

End Class
