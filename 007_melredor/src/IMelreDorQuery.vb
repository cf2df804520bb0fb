''' <summary>
''' Query contract that adds a date comparison on a column and returns the resulting where_clause.
''' </summary>
Public Interface IMelreDorQuery
	Function AddWhereDate(col As String, op As String, v As Date) As where_clause
End Interface
