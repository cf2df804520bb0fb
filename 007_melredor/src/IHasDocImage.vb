Imports System.ComponentModel
Public Interface IHasDocImage
	Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image)
	''' <summary>
	''' Accepts any BindingList, while getDocImages returns the narrower MelreDorBindingList type.
	''' </summary>
	Sub saveDocImages(dimgs As BindingList(Of Common.C_Document_Image))
End Interface
