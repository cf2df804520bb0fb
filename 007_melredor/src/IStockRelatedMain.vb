''' <summary>
''' Main record that adds a detail line for a stock number and an optional unit.
''' </summary>
Public Interface IStockRelatedMain(Of TDetail As IStockRelatedDetail)
	Function addLine(ddx As MelreDorContext, stockno As Integer, unitno As Integer?) As TDetail
End Interface
