' Adds validation to rule actions and reports changes to the owning rule. A total discount needs a
' discount stock item and excludes a line discount.
Namespace Invoice

Public Class Inv_Rule_Action
    Inherits DD.Invoice.Inv_Rule_Action
    Implements IDetailObject(Of Inv_Rule)

    Public tmpDetailLine As Object

    Public Sub setParent(ob As Inv_Rule) Implements IDetailObject(Of Inv_Rule).setParent
        'Do not Change the Next Line (or you break the auto implementation)
        setRule(ob)
    End Sub


    Public Function isValid() As Boolean
        ClearErrors()

        If total_discount_perc > 0 Then

            ' Add_Stock is only read once add_stockno is set, because OrElse short-circuits.
            If add_stockno Is Nothing OrElse Not Add_Stock.is_discount Then
                SetColumnError("add_stockno", "Total Discount Requires Discount Item")
                Return False
            End If
            If line_discount_perc <> 0 Then
                SetColumnError("line_discount_perc", "Total And Line Discount not allowed on same line")
                Return False
            End If

        End If

        Return True

    End Function

    Private Sub _PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        Try

            ' Any edit revalidates both this row and its parent rule, and exceptions from either
            ' are swallowed.
            isValid()

            Rule.isValid()

        Catch ex As Exception

        End Try


    End Sub


End Class

Public Class propInv_Rule_Action
    Inherits MelreDorDetailBindingList(Of Inv_Rule, Inv_Rule_Action)

    Public Sub New(stm As Inv_Rule)
        ' Links each action to its rule through the ruleno column.
        MyBase.New("ruleno", stm)
    End Sub

End Class
End Namespace
