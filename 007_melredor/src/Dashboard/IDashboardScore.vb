' Dashboard contract exposing a single read-only decimal score value.
Namespace Dashboard
Public Interface IDashboardScore
	ReadOnly Property Score As Decimal
End Interface
End Namespace
