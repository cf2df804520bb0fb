''' <summary>
''' Database task whose ProcessItem forwards each item, together with its context, to the delegate
''' given to the constructor.
''' </summary>
Public Class MultiConsumerTaskWithDBTask(Of T)
    Inherits MultiConsumerTaskWithDB(Of T)

    Public Sub New(h As ProcessItemDel)
        _handler = h
    End Sub

    Public Delegate Sub ProcessItemDel(ddx As MelreDorContext, itg As T)

    Private _handler As ProcessItemDel

    Public Overrides Sub ProcessItem(ddx As MelreDorContext, itg As T)

        _handler.Invoke(ddx, itg)

    End Sub

End Class
