' Adds no members to the inherited jobcard task type record.
Namespace Jobcard_
Public Class Jobcard_Task_Type
    Inherits DD.Jobcard_.Jobcard_Task_Type

End Class
End Namespace
