Namespace Customer
''' <summary>
''' Customer group differentiation record, arranged in a tree through parentno.
''' </summary>
Public Class Dbgroupdifferentiation
    Inherits melredor.DD.Customer.Dbgroupdifferentiation

End Class
End Namespace
