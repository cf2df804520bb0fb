''' <summary>
''' Queues the given items in the constructor; ProcessItem passes each item it receives to the
''' stored delegate, with no database context involved.
''' </summary>
Public Class MPCTaskList(Of T)
    Inherits MultiConsumerTask(Of T)

    Public Delegate Sub ProcessItemNoDBDelegate(itg As T)

    Public Sub New(items As IList(Of T), h As ProcessItemNoDBDelegate)
        _handler = h
        AddRange(items, True)
    End Sub

    Private _handler As ProcessItemNoDBDelegate

    Public Overrides Sub ProcessItem(itg As T)

        _handler.Invoke(itg)

    End Sub

End Class
