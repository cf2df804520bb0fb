' Adds price calculations and an auto-save path to the lookup row: Markup and Margin convert to
' and from special_exc using CostPrice, and the PropertyChanged handler keeps the two prices and
' special_active in step and, with AutoSave on, writes the four editable columns back through
' RowSaver.
Imports melredor.Utils

Namespace Queries
Partial Public Class stock_branch_special_lookup

    Public Property Markup As Decimal
        Get
            Return UtilPricing.CalcMarkupFromExcl(special_exc, CostPrice)
        End Get
        Set(value As Decimal)
            ' Goes through the special_exc setter, so the handler then recomputes special_inc.
            special_exc = UtilPricing.CalcPriceExcMarkupOnCost(_ddx, vatnosales, CostPrice, value)
        End Set
    End Property
    Public Property Margin As Decimal
        Get
            Return MarkupToMargin(Markup)
        End Get
        Set(value As Decimal)
            ' Setting Margin therefore also ends in a special_exc write.
            Markup = MarginToMarkup(value)
        End Set
    End Property


    Private Sub stock_branch_special_lookup_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "selected" Then
            Return
        End If

        If AutoSave Then
            ' Saves before the prices are recomputed; the recomputed price's own notification
            ' triggers a second save.
            selected = True
            RowSaver(_ddx)
        End If

        special_active = melredor.Stock.Stock_Branch_Special.SharedIsSpecialActive(special_begin, special_end)

        If e.PropertyName = "special_exc" Then
            special_inc = UtilPricing.IncFromEx(_ddx, vatnosales, special_exc, True)
        End If

        If e.PropertyName = "special_inc" Then
            special_exc = UtilPricing.ExFromInc(_ddx, vatnosales, special_inc, 2)
        End If

    End Sub

    Public Sub RowSaver(ByVal ddx As MelreDorContext)

        Try
            Dim ret As Integer = 0
            Dim cols As New List(Of String)
            Dim wheres As New List(Of String)
            Dim addColToClause =
            Sub(colname As String)
                cols.Add(String.Format("{0} = @{0}", colname))
                ' Only rows where some column differs are updated; is distinct from treats two
                ' NULLs as equal.
                wheres.Add(String.Format("{0} is distinct from @{0}", colname))
            End Sub
            addColToClause("special_begin")
            addColToClause("special_end")
            addColToClause("special_exc")
            addColToClause("special_inc")


            Dim stxt As String = String.Join(", ", cols.ToArray())
            Dim setwhere As String = String.Join(" OR ", wheres.ToArray())
            Dim sql = "UPDATE stock_branch_special SET " & stxt & "  WHERE BRSPECIALNO = @BRSPECIALNO AND (" & setwhere & ")"
            ret = ddx.runSQL(sql, Me)

            'if we got here there is no error
            ClearErrors()
        Catch ex As Exception
            ' Errors are recorded, not thrown, so a failed save never escapes the triggering
            ' setter.
            SetColumnError("", ex.Message)
        End Try
    End Sub

End Class
End Namespace
