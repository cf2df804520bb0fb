Namespace Common
''' <summary>
''' Generated entity class; adds nothing to its base type.
''' </summary>
Public Class C_Reports_Customized
    Inherits melredor.DD.Common.C_Reports_Customized
End Class
End Namespace
