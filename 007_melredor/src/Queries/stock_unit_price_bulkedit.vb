' Keeps the ten price levels of a stock price row in step during bulk editing, and writes each
' change straight to STOCK_UNIT_PRICE. Each level has an inclusive price, an exclusive price and a
' markup on CostPrice. Setting any one of the three recomputes the other two through UtilPricing,
' using the row's vatnosales and the context, and then calls RowSaver. The Margin properties
' convert to and from markup and go through the markup setters, so they trigger the same recompute
' and save. RowSaver sends one UPDATE covering all ten levels of the row and does nothing when
' use_group_pricing is set.
Namespace Queries

Public Class stock_unit_price_bulkedit
    Inherits stock_bulkpriceedit

    ''' <summary>
    ''' Raises PropertyHasChanged on every assignment, even when the value is unchanged; RowSaver
    ''' turns this on whenever it saves, so every row that has been edited ends up selected.
    ''' </summary>
    Public Property Selected As Boolean
        Set(value As Boolean)
            _selected = value
            PropertyHasChanged("Selected")
        End Set
        Get
            Return _selected
        End Get
    End Property
    Private _selected As Boolean = False


    ''' <summary>
    ''' Cost basis read by every markup calculation and by the markup setters. It is held only in
    ''' memory and is not one of the columns RowSaver writes, so it must be set before any price,
    ''' markup or margin is edited.
    ''' </summary>
    Public Property CostPrice As Decimal

    'override parent price setters to:
    '1. set value in db

    Public Overrides Property pr10_inc As Decimal
        Set(value As Decimal)
            ' Writes go to MyBase members rather than to this class's overrides. Deriving the
            ' exclusive price and markup therefore does not re-enter another setter, which would
            ' recompute again and issue extra saves. Order matters: the exclusive price is derived
            ' from the new inclusive value first, and the markup is then taken from that derived
            ' exclusive price.
            MyBase.pr10_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr10_exc = CalcPriceExcFromInc(value)
            ' pr10_exc here reads the override, whose getter just returns the base value set on
            ' the line above.
            MyBase.markup10 = CalcMarkupFromExcl(pr10_exc)
            ' A save happens on every single edit, and each save writes all ten levels, not only
            ' level 10.
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr10_inc
        End Get
    End Property
    ''' <summary>
    ''' Levels 9 down to 1 repeat the level 10 inclusive setter exactly, so any change to the
    ''' recompute order must be copied to all ten.
    ''' </summary>
    Public Overrides Property pr9_inc As Decimal
        Set(value As Decimal)
            MyBase.pr9_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr9_exc = CalcPriceExcFromInc(value)
            MyBase.markup9 = CalcMarkupFromExcl(pr9_exc)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr9_inc
        End Get
    End Property
    Public Overrides Property pr8_inc As Decimal
        Set(value As Decimal)
            MyBase.pr8_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr8_exc = CalcPriceExcFromInc(value)
            MyBase.markup8 = CalcMarkupFromExcl(pr8_exc)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr8_inc
        End Get
    End Property
    Public Overrides Property pr7_inc As Decimal
        Set(value As Decimal)
            MyBase.pr7_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr7_exc = CalcPriceExcFromInc(value)
            MyBase.markup7 = CalcMarkupFromExcl(pr7_exc)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr7_inc
        End Get
    End Property
    Public Overrides Property pr6_inc As Decimal
        Set(value As Decimal)
            MyBase.pr6_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr6_exc = CalcPriceExcFromInc(value)
            MyBase.markup6 = CalcMarkupFromExcl(pr6_exc)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr6_inc
        End Get
    End Property
    Public Overrides Property pr5_inc As Decimal
        Set(value As Decimal)
            MyBase.pr5_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr5_exc = CalcPriceExcFromInc(value)
            MyBase.markup5 = CalcMarkupFromExcl(pr5_exc)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr5_inc
        End Get
    End Property
    Public Overrides Property pr4_inc As Decimal
        Set(value As Decimal)
            MyBase.pr4_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr4_exc = CalcPriceExcFromInc(value)
            MyBase.markup4 = CalcMarkupFromExcl(pr4_exc)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr4_inc
        End Get
    End Property
    Public Overrides Property pr3_inc As Decimal
        Set(value As Decimal)
            MyBase.pr3_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr3_exc = CalcPriceExcFromInc(value)
            MyBase.markup3 = CalcMarkupFromExcl(pr3_exc)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr3_inc
        End Get
    End Property
    Public Overrides Property pr2_inc As Decimal
        Set(value As Decimal)
            MyBase.pr2_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr2_exc = CalcPriceExcFromInc(value)
            MyBase.markup2 = CalcMarkupFromExcl(pr2_exc)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr2_inc
        End Get
    End Property
    Public Overrides Property pr1_inc As Decimal
        Set(value As Decimal)
            MyBase.pr1_inc = value
            '2. then use CostPrice and setter values to calculate, and set excl and markup
            MyBase.pr1_exc = CalcPriceExcFromInc(value)
            MyBase.markup1 = CalcMarkupFromExcl(pr1_exc)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr1_inc
        End Get
    End Property
    '2 exc price
    Public Overrides Property pr10_exc As Decimal
        Set(value As Decimal)
            ' Here the exclusive price is the input: the inclusive price is derived from it, and
            ' the markup comes from the same exclusive value against CostPrice. Only base members
            ' are written before the single save.
            MyBase.pr10_exc = value
            MyBase.pr10_inc = CalcPriceIncFromExc(value)
            MyBase.markup10 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr10_exc
        End Get
    End Property
    Public Overrides Property pr9_exc As Decimal
        Set(value As Decimal)
            MyBase.pr9_exc = value
            MyBase.pr9_inc = CalcPriceIncFromExc(value)
            MyBase.markup9 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr9_exc
        End Get
    End Property
    Public Overrides Property pr8_exc As Decimal
        Set(value As Decimal)
            MyBase.pr8_exc = value
            MyBase.pr8_inc = CalcPriceIncFromExc(value)
            MyBase.markup8 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr8_exc
        End Get
    End Property
    Public Overrides Property pr7_exc As Decimal
        Set(value As Decimal)
            MyBase.pr7_exc = value
            MyBase.pr7_inc = CalcPriceIncFromExc(value)
            MyBase.markup7 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr7_exc
        End Get
    End Property
    Public Overrides Property pr6_exc As Decimal
        Set(value As Decimal)
            MyBase.pr6_exc = value
            MyBase.pr6_inc = CalcPriceIncFromExc(value)
            MyBase.markup6 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr6_exc
        End Get
    End Property
    Public Overrides Property pr5_exc As Decimal
        Set(value As Decimal)
            MyBase.pr5_exc = value
            MyBase.pr5_inc = CalcPriceIncFromExc(value)
            MyBase.markup5 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr5_exc
        End Get
    End Property
    Public Overrides Property pr4_exc As Decimal
        Set(value As Decimal)
            MyBase.pr4_exc = value
            MyBase.pr4_inc = CalcPriceIncFromExc(value)
            MyBase.markup4 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr4_exc
        End Get
    End Property
    Public Overrides Property pr3_exc As Decimal
        Set(value As Decimal)
            MyBase.pr3_exc = value
            MyBase.pr3_inc = CalcPriceIncFromExc(value)
            MyBase.markup3 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr3_exc
        End Get
    End Property
    Public Overrides Property pr2_exc As Decimal
        Set(value As Decimal)
            MyBase.pr2_exc = value
            MyBase.pr2_inc = CalcPriceIncFromExc(value)
            MyBase.markup2 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr2_exc
        End Get
    End Property
    ''' <summary>
    ''' Level 1 follows the same pattern as the other exclusive setters.
    ''' </summary>
    Public Overrides Property pr1_exc As Decimal
        Set(value As Decimal)
            MyBase.pr1_exc = value
            MyBase.pr1_inc = CalcPriceIncFromExc(value)
            MyBase.markup1 = CalcMarkupFromExcl(value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.pr1_exc
        End Get
    End Property
    'markup

    Public Overrides Property markup10 As Decimal
        Set(value As Decimal)
            ' A markup edit derives both prices independently from CostPrice and the markup,
            ' rather than deriving one price from the other, so each result comes from its own
            ' UtilPricing formula.
            MyBase.markup10 = value
            MyBase.pr10_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr10_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup10
        End Get
    End Property
    ''' <summary>
    ''' Levels 9 down to 1 follow the same pattern as markup10.
    ''' </summary>
    Public Overrides Property markup9 As Decimal
        Set(value As Decimal)
            MyBase.markup9 = value
            MyBase.pr9_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr9_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup9
        End Get
    End Property
    Public Overrides Property markup8 As Decimal
        Set(value As Decimal)
            MyBase.markup8 = value
            MyBase.pr8_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr8_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup8
        End Get
    End Property
    Public Overrides Property markup7 As Decimal
        Set(value As Decimal)
            MyBase.markup7 = value
            MyBase.pr7_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr7_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup7
        End Get
    End Property
    Public Overrides Property markup6 As Decimal
        Set(value As Decimal)
            MyBase.markup6 = value
            MyBase.pr6_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr6_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup6
        End Get
    End Property
    Public Overrides Property markup5 As Decimal
        Set(value As Decimal)
            MyBase.markup5 = value
            MyBase.pr5_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr5_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup5
        End Get
    End Property
    Public Overrides Property markup4 As Decimal
        Set(value As Decimal)
            MyBase.markup4 = value
            MyBase.pr4_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr4_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup4
        End Get
    End Property
    Public Overrides Property markup3 As Decimal
        Set(value As Decimal)
            MyBase.markup3 = value
            MyBase.pr3_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr3_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup3
        End Get
    End Property
    Public Overrides Property markup2 As Decimal
        Set(value As Decimal)
            MyBase.markup2 = value
            MyBase.pr2_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr2_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup2
        End Get
    End Property
    Public Overrides Property markup1 As Decimal
        Set(value As Decimal)
            MyBase.markup1 = value
            MyBase.pr1_inc = CalcPriceIncMarkupOnCost(CostPrice, value)
            MyBase.pr1_exc = CalcPriceExcMarkupOnCost(CostPrice, value)
            RowSaver(_ddx)
        End Set
        Get
            Return MyBase.markup1
        End Get
    End Property
    '3. margin

    Public Property Margin10 As Decimal
        Set(value As Decimal)
            ' Margin has no storage of its own. The setter converts it to markup and assigns it
            ' through the overridden markup10 setter, not MyBase, so both prices are recomputed
            ' and the row is saved just as for a direct markup edit.
            markup10 = Utils.MarginToMarkup(value)
        End Set
        Get
            ' Read back by converting the stored markup, so a margin that was set returns through
            ' the MarginToMarkup and MarkupToMargin round trip.
            Return Utils.MarkupToMargin(markup10)
        End Get
    End Property
    Public Property Margin9 As Decimal
        Set(value As Decimal)
            markup9 = Utils.MarginToMarkup(value)
        End Set
        Get
            Return Utils.MarkupToMargin(markup9)
        End Get
    End Property
    Public Property Margin8 As Decimal
        Set(value As Decimal)
            markup8 = Utils.MarginToMarkup(value)
        End Set
        Get
            Return Utils.MarkupToMargin(markup8)
        End Get
    End Property
    Public Property Margin7 As Decimal
        Set(value As Decimal)
            markup7 = Utils.MarginToMarkup(value)
        End Set
        Get
            Return Utils.MarkupToMargin(markup7)
        End Get
    End Property
    Public Property Margin6 As Decimal
        Set(value As Decimal)
            markup6 = Utils.MarginToMarkup(value)
        End Set
        Get
            Return Utils.MarkupToMargin(markup6)
        End Get
    End Property
    Public Property Margin5 As Decimal
        Set(value As Decimal)
            markup5 = Utils.MarginToMarkup(value)
        End Set
        Get
            Return Utils.MarkupToMargin(markup5)
        End Get
    End Property
    Public Property Margin4 As Decimal
        Set(value As Decimal)
            markup4 = Utils.MarginToMarkup(value)
        End Set
        Get
            Return Utils.MarkupToMargin(markup4)
        End Get
    End Property
    Public Property Margin3 As Decimal
        Set(value As Decimal)
            markup3 = Utils.MarginToMarkup(value)
        End Set
        Get
            Return Utils.MarkupToMargin(markup3)
        End Get
    End Property
    Public Property Margin2 As Decimal
        Set(value As Decimal)
            markup2 = Utils.MarginToMarkup(value)
        End Set
        Get
            Return Utils.MarkupToMargin(markup2)
        End Get
    End Property
    Public Property Margin1 As Decimal
        Set(value As Decimal)
            markup1 = Utils.MarginToMarkup(value)
        End Set
        Get
            Return Utils.MarkupToMargin(markup1)
        End Get
    End Property

    ''' <summary>
    ''' Persists all thirty price and markup columns of this row, keyed by priceno, in one UPDATE.
    ''' It is called at the end of every price and markup setter, after the base values have already
    ''' changed.
    ''' </summary>
    Private Sub RowSaver(ddx As MelreDorContext)
        ' With group pricing on, edits change only the in-memory values: nothing is written and
        ' Selected is left as it was.
        If use_group_pricing Then Exit Sub
        Selected = True 'hack to force it into an insert/update in the base class
        Try
            Dim rowsaffected As Integer
            'update 10 prices, markups
            Dim clist As New List(Of String)
            Dim wherelist As New List(Of String)
            ' Builds one SET fragment and one change test per level. For i = 3 the templates give
            ' "markup3 = @markup3,pr3_inc = @pr3_inc,pr3_exc = @pr3_exc" and "(markup3 <> @markup3
            ' OR pr3_inc <> @pr3_inc OR pr3_exc <> @pr3_exc)".
            For i As Integer = 1 To 10
                Dim d As New Dictionary(Of String, String)
                d("i") = CStr(i)
                clist.Add(AppCore.Utils.TemplateCurlyBrackets("markup{i} = @markup{i}," &
                                                      "pr{i}_inc = @pr{i}_inc," &
                                                      "pr{i}_exc = @pr{i}_exc", d))
                wherelist.Add(AppCore.Utils.TemplateCurlyBrackets("(markup{i} <> @markup{i} OR " &
                                                          "pr{i}_inc <> @pr{i}_inc OR " &
                                                          "pr{i}_exc <> @pr{i}_exc)", d))
            Next
            ' Joining gives ten SET fragments separated by commas and ten change tests joined by
            ' OR, so the WHERE clause matches when any one of the thirty columns differs.
            Dim csql As String = String.Join(", ", clist.ToArray)
            Dim wheresql As String = String.Join(" OR ", wherelist.ToArray)
            Dim sql As String
            ' The row is picked by priceno and updated only when at least one stored value differs
            ' from the new ones. Saving a row whose values already match the database therefore
            ' affects no rows.
            sql = "UPDATE STOCK_UNIT_PRICE SET" & _
                " " & csql & _
                "  WHERE priceno = @priceno AND (" & _
                wheresql & _
                ")"

            ' The parameter names match this object's own property names, and the object itself is
            ' passed with the SQL; the affected-row count is kept in a local and not otherwise
            ' used.
            rowsaffected = ddx.runSQL(sql, Me)
            ' A successful run removes any earlier error on the row.
            ClearErrors()
        Catch ex As Exception
            ' A failure does not reach the setter that called this. The message is attached as an
            ' error with an empty column name, and the base values already changed in memory stay
            ' as they are.
            SetColumnError("", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Markup of an exclusive price over CostPrice; the inclusive setters and the exclusive setters
    ''' both use it.
    ''' </summary>
    Private Function CalcMarkupFromExcl(price_excl As Decimal) As Decimal
        Return UtilPricing.CalcMarkupFromExcl(price_excl, CostPrice)
    End Function

    Private Function CalcPriceExcFromInc(priceinc As Decimal) As Decimal
        ' Delegates with the context and the row's vatnosales; it is private because only the
        ' inclusive setters call it.
        Return UtilPricing.CalcPriceExcFromInc(_ddx, vatnosales, priceinc)
    End Function
    ''' <summary>
    ''' Public, unlike the two helpers around it, so callers can work out an inclusive price for
    ''' this row without setting anything.
    ''' </summary>
    Public Function CalcPriceIncFromExc(priceexc As Decimal) As Decimal
        Return UtilPricing.CalcPriceIncFromExc(_ddx, vatnosales, priceexc)
    End Function
    ''' <summary>
    ''' Takes the cost as an argument instead of reading CostPrice, so any cost can be priced; the
    ''' markup setters pass CostPrice.
    ''' </summary>
    Public Function CalcPriceExcMarkupOnCost(cost As Decimal, markup As Decimal) As Decimal
        Return UtilPricing.CalcPriceExcMarkupOnCost(_ddx, vatnosales, cost, markup)
    End Function
    ''' <summary>
    ''' Inclusive counterpart of the function above, with the same arguments and delegation.
    ''' </summary>
    Public Function CalcPriceIncMarkupOnCost(cost As Decimal, markup As Decimal) As Decimal
        Return UtilPricing.CalcPriceIncMarkupOnCost(_ddx, vatnosales, cost, markup)
    End Function

End Class
End Namespace
