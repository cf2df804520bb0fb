''' <summary>
''' Exposes a nullable document image number and a C_Document_Image property.
''' </summary>
Public Interface IDocImageImpl

	Property docimgno As Integer?
	Property Docimg As Common.C_Document_Image
End Interface
