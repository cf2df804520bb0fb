' Validates rule requirements and revalidates their owning rule on any edit. A requirement may
' name a stock item or a stock group, but not both.
Namespace Invoice
           
Public Class Inv_Rule_Req
   Inherits DD.Invoice.Inv_Rule_Req
    Implements IDetailObject(Of Inv_Rule)

    Public Sub setParent(ob As Inv_Rule) Implements IDetailObject(Of Inv_Rule).setParent
        'Do not Change the Next Line (or you break the auto implementation)
        setRule(ob)
    End Sub


    Public Function isValid() As Boolean
        ClearErrors()

        If stockno IsNot Nothing Then
            ' When both are set, the same message is put on both columns, so either field shows
            ' the conflict.
            If groupno IsNot Nothing Then
                SetColumnError("stockno", "Stock Item and Group can't be selected at same time")
                SetColumnError("groupno", "Stock Item and Group can't be selected at same time")
                Return False
            End If

        End If


        Return True

    End Function

    Private Sub _PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        Try

            isValid()

            ' The parent is only validated when the rule is already loaded; exceptions are
            ' swallowed.
            If isloadedRule() Then
                Rule.isValid()
            End If

        Catch ex As Exception

        End Try


    End Sub


End Class

Public Class propInv_Rule_Req
    Inherits MelreDorDetailBindingList(Of Inv_Rule, Inv_Rule_Req)

    Public Sub New(stm As Inv_Rule)
        MyBase.New("ruleno", stm)
    End Sub

End Class
End Namespace
