''' <summary>
''' Untyped list operations that delete one object or save, both given a MelreDorContext.
''' </summary>
Public Interface IMelreDorBindingList
	Sub Delete(ddx As MelreDorContext, ob As Object)
	Sub Save(ddx As MelreDorContext)
End Interface
