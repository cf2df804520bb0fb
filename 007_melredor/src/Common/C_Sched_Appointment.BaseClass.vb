Namespace Common
Partial Public Class C_Sched_Appointment
    Inherits melredor.DD.Common.C_Sched_Appointment
End Class
End Namespace
