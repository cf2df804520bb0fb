Namespace Common
Partial Public Class C_Sched_Aptmnt_Resource
    Inherits melredor.DD.Common.C_Sched_Aptmnt_Resource
End Class
End Namespace
