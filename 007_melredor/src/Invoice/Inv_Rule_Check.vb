' Holds quantity checks for a rule, each with a check type and a quantity. IsValidQty tests an
' invoice quantity against them, and InvalidQtyFeedback gives the matching message. GetList
' supplies the type codes with display text for selection lists. Edits revalidate the parent rule
' once ruleno is set.
Namespace Invoice

Public Class Inv_Rule_Check
    Inherits DD.Invoice.Inv_Rule_Check
    Implements IDetailObject(Of Inv_Rule)

    Class CheckTypes
        Public Shared EXACT_QTY As String = "EXACT_QTY"
        Public Shared MUL_QTY As String = "MUL_QTY" ' Allow any number of times of quantity to match
        Public Shared MIN_QTY As String = "MIN_QTY" ' Allow any number of times to match but not less than ## of quantity

        ''' <summary>
        ''' Pairs each type code with its display text, in the order Exact, Multiple Of and At
        ''' Least.
        ''' </summary>
        Public Shared Function GetList() As List(Of Misc.GenericValueDescriptionClass)
            Dim Ret As New List(Of Misc.GenericValueDescriptionClass)

            Ret.Add(New Misc.GenericValueDescriptionClass(EXACT_QTY, "Exact"))
            Ret.Add(New Misc.GenericValueDescriptionClass(MUL_QTY, "Multiple Of"))
            Ret.Add(New Misc.GenericValueDescriptionClass(MIN_QTY, "At Least"))

            Return Ret
        End Function

    End Class

    Public Sub Init(ddx As MelreDorContext)

        ' New checks default to requiring exactly quantity 1.
        rule_type = CheckTypes.EXACT_QTY
        quantity = 1

    End Sub

    Public Function IsValidQty(invoiceqty As Decimal) As Boolean


        ' With a quantity of 3, Exact accepts only 3 and At Least accepts 5. Multiple Of accepts 6
        ' but rejects 7, since 7 Mod 3 = 1. An unknown type returns False.
        Select Case rule_type

            Case CheckTypes.EXACT_QTY

                Return (invoiceqty = quantity)

            Case CheckTypes.MIN_QTY

                Return (invoiceqty >= quantity)

            Case CheckTypes.MUL_QTY

                Return ((invoiceqty Mod quantity) = 0)


        End Select


    End Function

    Public Function InvalidQtyFeedback(invoiceqty As Decimal) As String


        ' Gives the message for the same types IsValidQty tests, quoting the configured quantity.
        Select Case rule_type

            Case CheckTypes.EXACT_QTY
                Return $"Not Exactly {quantity}"

            Case CheckTypes.MIN_QTY
                Return $"Not At Least {quantity}"

            Case CheckTypes.MUL_QTY
                Return $"Not Multiple Of {quantity}"

        End Select

        Return False

    End Function

    Public Sub setParent(ob As Inv_Rule) Implements IDetailObject(Of Inv_Rule).setParent
        'Do not Change the Next Line (or you break the auto implementation)
        setRule(ob)
    End Sub

    Public Function isValid() As Boolean
        ClearErrors()
        Return True
    End Function

    Private Sub _PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        Try

            isValid()

            ' The parent rule is only validated once the check is linked to a rule; exceptions are
            ' swallowed.
            If ruleno IsNot Nothing Then
                Rule.isValid()
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class

Public Class propInv_Rule_Check
    Inherits MelreDorDetailBindingList(Of Inv_Rule, Inv_Rule_Check)

    Public Sub New(stm As Inv_Rule)
        MyBase.New("ruleno", stm)
    End Sub

End Class
End Namespace
