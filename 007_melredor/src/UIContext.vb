''' <summary>
''' The UI thread's SynchronizationContext, remembered by the program before it starts work on
''' other threads.
''' </summary>
Public Module UIContext

    Public SyncContext As Threading.SynchronizationContext

    ''' <summary>
    ''' Call on the UI thread.
    ''' </summary>
    Public Sub setUISyncContext()
        SyncContext = Threading.SynchronizationContext.Current
    End Sub

End Module
