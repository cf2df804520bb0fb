' Holds the short codes for customer pricing methods and pairs each code with a readable label.
Imports melredor.Customer
Imports melredor.Misc

Namespace Customer
Public Class CustomerPricingTypes

    Public Shared PriceLevel As String = "PL"
    Public Shared MarkupOnMaxCost As String = "MUMC"
    Public Shared BranchPriceLevel As String = "BRPL"
    Public Shared CostPrice As String = "COST"

    ''' <summary>
    ''' Builds a new list on each call, pairing each shared code's current value with its label in
    ''' declaration order.
    ''' </summary>
    Public Shared Function All() As List(Of GenericValueDescriptionClass)
        Dim l As New List(Of GenericValueDescriptionClass)
        l.Add(New GenericValueDescriptionClass(PriceLevel, "Price Level"))
        l.Add(New GenericValueDescriptionClass(MarkupOnMaxCost, "Markup On Maximum of AvgCost,Supplier List,Last Purchase"))
        l.Add(New GenericValueDescriptionClass(BranchPriceLevel, "Branch Price Level"))
        l.Add(New GenericValueDescriptionClass(CostPrice, "Cost Price"))
        Return l
    End Function


End Class
End Namespace
