' Runs the gl_eft_batch_lookup query: the constructor sets _readonly_fast_mode, and All creates an
' instance, calls Run, then returns List.
Namespace Queries
	Public Class gl_eft_batch_lookup_qry
		Inherits MelreDorQuery(Of gl_eft_batch_lookup)

		Sub New(ddx As MelreDorContext)
			MyBase.New(ddx)

			_readonly_fast_mode = True
		End Sub

		Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of gl_eft_batch_lookup)
			Dim qry As New gl_eft_batch_lookup_qry(ddx)
			qry.Run()
			Return qry.List
		End Function


	End Class


End Namespace
