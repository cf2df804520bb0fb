Namespace Queries
Public Class GL_CashJournal_Lookup_qry
    Inherits MelreDorQuery(Of GL_CashJournal_Lookup)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of GL_CashJournal_Lookup)
		Dim q As GL_CashJournal_Lookup_qry
		q = New GL_CashJournal_Lookup_qry(ddx)
		q.Run()
		Return q.List
	End Function

End Class
End Namespace
