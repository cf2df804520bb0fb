' Holds the VAT code constants and builds, on request, a list of value and description pairs from
' five of them.
Imports melredor.Misc

Namespace Common
''' <summary>
''' Single-letter VAT codes stored in vatkode.
''' </summary>
Public NotInheritable Class VATcodes
    Public Const Input As String = "I"
    Public Const Output As String = "O"
    Public Const ZeroRated As String = "Z"
    Public Const Exempt As String = "E"
    Public Const NotApplicable As String = "N"
    Public Const BadDebt As String = "B"
    ''' <summary>
    ''' Only this code has two letters; every other constant here is a single letter.
    ''' </summary>
    Public Const InputCapital As String = "IC"


    ''' <summary>
    ''' BadDebt and InputCapital are left out of this pick list.
    ''' </summary>
    Public Shared Function listing() As List(Of GenericValueDescriptionClass)
        ' A new list is built on each call, so a caller can change what it gets back without
        ' affecting later calls.
        Dim collection As New List(Of GenericValueDescriptionClass)

        ' Each entry pairs the stored code with a label that starts with that code, so Input gives
        ' the value "I" and the text "I: Input".
        collection.Add(New GenericValueDescriptionClass(Input, "I: Input"))
        collection.Add(New GenericValueDescriptionClass(Output, "O: Output"))
        collection.Add(New GenericValueDescriptionClass(ZeroRated, "Z: Zero Rated"))
        collection.Add(New GenericValueDescriptionClass(Exempt, "E: Exempt"))
        collection.Add(New GenericValueDescriptionClass(NotApplicable, "N: Not Applicable"))

        Return collection
    End Function
End Class
End Namespace
