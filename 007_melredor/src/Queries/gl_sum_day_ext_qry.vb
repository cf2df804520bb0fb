' Runs the gl_sum_day_ext query: the constructor sets _readonly_fast_mode, and All builds one,
' calls Run, returns List.
Namespace Queries
	Public Class gl_sum_day_ext_qry
		Inherits MelreDorQuery(Of gl_sum_day_ext)

		Sub New(ddx As MelreDorContext)
			MyBase.New(ddx)

			_readonly_fast_mode = True
		End Sub

		Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of gl_sum_day_ext)
			Dim qry As New gl_sum_day_ext_qry(ddx)
			qry.Run()
			Return qry.List
		End Function


	End Class


End Namespace
