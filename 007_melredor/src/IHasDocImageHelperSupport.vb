''' <summary>
''' Creates a new object from a given C_Document_Image, returned untyped as Object.
''' </summary>
Public Interface IHasDocImageHelperSupport
	Function NewImage(img As Common.C_Document_Image) As Object
End Interface
