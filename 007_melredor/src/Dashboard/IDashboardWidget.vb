Namespace Dashboard
'Interface for constructing dashboard widget to be used in a dashboard.
Public Interface IDashboardWidget
    Sub Init(ddx As MelreDorContext, dshared As DashboardShared)
    ReadOnly Property Title As String
    ''' <summary>
    ''' ID is exposed separately from Title, and neither is settable through this interface.
    ''' </summary>
    ReadOnly Property ID As String
End Interface
End Namespace
