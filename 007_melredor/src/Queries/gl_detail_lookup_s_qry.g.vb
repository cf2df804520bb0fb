Namespace Queries
Public Class gl_detail_lookup_s_qry
    Inherits MelreDorQuery(Of gl_detail_lookup_s)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of gl_detail_lookup_s)
		Dim q As gl_detail_lookup_s_qry
		q = New gl_detail_lookup_s_qry(ddx)
		q.Run()
		Return q.List
	End Function

End Class
End Namespace
