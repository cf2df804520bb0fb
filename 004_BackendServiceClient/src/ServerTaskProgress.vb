' Carries one progress report for a server task. The ZMQ subscriber deserializes it from JSV and
' queues an event only when taskid is set. The response type reuses the same fields.
Imports ServiceStack.ServiceInterface.ServiceModel

Public Class ServerTaskProgress
    Implements ServiceStack.ServiceInterface.ServiceModel.IHasResponseStatus
    Public Property status As String = ""
    Public Property percentage As Decimal = 0
    Public Property taskname As String = ""
    Public Property taskid As String
    Public Property stacktrace As String
    Public Property complete As Boolean = False
    Public Property cancelled As Boolean = False
    Public Property failure As Boolean = False
    Public Property database As ServerDatabase = Nothing
    Public Property tasktype As String
    Public _event_fired As Boolean = False
    ''' <summary>
    ''' Each new instance starts with its own fresh GUID string unless a value is assigned
    ''' afterwards.
    ''' </summary>
    Public Property TaskStatusID As String = Guid.NewGuid.ToString
    Public Property ResponseStatus As ServiceStack.ServiceInterface.ServiceModel.ResponseStatus Implements ServiceStack.ServiceInterface.ServiceModel.IHasResponseStatus.ResponseStatus

End Class
Public Class ServerTaskProgressResponse
    Inherits ServerTaskProgress
End Class
