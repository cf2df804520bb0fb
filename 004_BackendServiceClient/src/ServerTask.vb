' Defines a task request carrying a name, two string parameters and an id; the response type
' reuses those fields.
Imports ServiceStack.ServiceInterface.ServiceModel

Public Class ServerTask
    Inherits bscBase
    Public Property TaskName As String
    Public Property Parameter1 As String
    Public Property Parameter2 As String
    Public Property TaskID As String


End Class
Public Class ServerTaskResponse
    Inherits ServerTask
End Class
