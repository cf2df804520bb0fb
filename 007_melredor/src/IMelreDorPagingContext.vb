''' <summary>
''' Paging contract with first, last, next and previous moves, page size, record count, display
''' text, a Changed event and the untyped list.
''' </summary>
Public Interface IMelreDorPagingContext
    Delegate Sub ChangedEventHandler()
    Sub MoveFirst()
    Sub MoveLast()
    Sub MoveNext()
    Sub MovePrevious()
    ReadOnly Property Text As String
    Property PageSize As Integer
    ReadOnly Property RecordCount As Integer
    Event Changed As ChangedEventHandler
    ReadOnly Property __List As Object
    ReadOnly Property __datatype As Type

End Interface
