' Query over cashup_summary rows: it turns on _readonly_fast_mode, and its shared All runs a new
' query and returns its List.
Namespace Queries
Public Class cashup_summary_qry
    Inherits MelreDorQuery(Of cashup_summary)
    
    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub
    
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of cashup_summary)
        Dim q As New cashup_summary_qry(ddx)
        Call q.Run()
        Return q.List
    End Function

End Class
End Namespace
