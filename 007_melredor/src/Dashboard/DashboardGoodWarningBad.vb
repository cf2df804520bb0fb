' Three-level status rating for dashboard items: good, warning or bad.
Namespace Dashboard
Public Enum DashboardGoodWarningBad
	Good
	Warning
	Bad
End Enum
End Namespace
