' Named dashboard element, initialised with a MelreDorContext and a DashboardShared object.
Namespace Dashboard
Public Interface IDashboardElement
    Sub Init(ddx As MelreDorContext, dshared As DashboardShared)
    ReadOnly Property Name As String
End Interface
End Namespace
