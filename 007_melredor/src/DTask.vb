''' <summary>
''' Contract for a task that runs against a MelreDorContext, raises Progress with a percentage and
''' message, raises Completed, reports exceptions, and keeps notice and exception lists.
''' </summary>
Public Interface DTask
    Event ExceptionHappened(ex As Exception)
    ReadOnly Property TaskName As String
    Delegate Sub ProgressEventHandler(taskperc As Integer, taskmsg As String)
    Delegate Sub CompletedEventHandler()
    Event Progress As ProgressEventHandler
    Event Completed As CompletedEventHandler
    Sub Run(ddx As MelreDorContext)
    Sub setUISyncContext()
    Property TaskController As DTaskMaster
    Property Notices As List(Of String)
    Property Exceptions As List(Of Exception)
End Interface
