Namespace Common
'Configuration elements
Public Class C_Config
    Inherits melredor.DD.Common.C_Config

End Class
End Namespace
