''' <summary>
''' Detail line with an optional stock number, a quantity and a validity check.
''' </summary>
Public Interface IStockRelatedDetail
	Property stockno As Integer?
	Function isValid() As Boolean
	Property quantity As Decimal
End Interface
