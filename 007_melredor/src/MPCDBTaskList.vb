''' <summary>
''' Builds a database task from a handler delegate and queues the given items during construction.
''' </summary>
Public Class MPCDBTaskList(Of T)
    Inherits MultiConsumerTaskWithDBTask(Of T)

    Public Sub New(items As IList(Of T), h As MultiConsumerTaskWithDBTask(Of T).ProcessItemDel)
        MyBase.New(h)
        Me.AddRange(items, True)
    End Sub

End Class
