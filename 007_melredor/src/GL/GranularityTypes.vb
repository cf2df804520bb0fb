' Period granularity choices in the GL namespace: month, quarter or year.
Namespace GL
Public Enum GranularityTypes
	Month
	Quarter
	Year
End Enum
End Namespace
