' Shared string codes that mark a customer allocation as either linked or amount-based.
Imports MelreDorExtension3


Namespace Customer
Public Class CustomerAllocationTypes

    Public Shared Linked As String = "L"
    Public Shared Amount As String = "A"

End Class
End Namespace
