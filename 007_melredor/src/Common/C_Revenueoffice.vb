Namespace Common
''' <summary>
''' Generated entity class; adds nothing to its base type.
''' </summary>
Public Class C_Revenueoffice
    Inherits melredor.DD.Common.C_Revenueoffice
End Class
End Namespace
