' Holds the one-letter VAT class codes and builds a fresh value-and-label list of all five for
' pick lists. The list runs in the order input, output, zero/exempt, not applicable, other.
Imports melredor.Misc

Namespace Common
Public NotInheritable Class VATclass
    Public Const Input As String = "I"
    Public Const Output As String = "O"
    ''' <summary>
    ''' Zero rated and exempt share Z here, matching the identification that C_Tax_System.Create
    ''' gives both rates.
    ''' </summary>
    Public Const ZeroExempt As String = "Z"
    Public Const NotApplicable As String = "N"
    Public Const Other As String = "T"

    Public Shared Function listing() As List(Of GenericValueDescriptionClass)
        Dim x As List(Of GenericValueDescriptionClass) = New List(Of GenericValueDescriptionClass)
        x.Add(New GenericValueDescriptionClass(Input, "I: Input"))
        x.Add(New GenericValueDescriptionClass(Output, "O: Output"))
        x.Add(New GenericValueDescriptionClass(ZeroExempt, "Z: Zero/Exempt"))
        x.Add(New GenericValueDescriptionClass(NotApplicable, "N: Not Applicable"))
        x.Add(New GenericValueDescriptionClass(Other, "T: Other"))
        Return x
    End Function
End Class
End Namespace
