' Query over commission_payments_jobcard rows: it sets _readonly_fast_mode, and its shared All
' builds, runs and returns a fresh List on every call.
Namespace Queries
Public Class commission_payments_jobcard_qry
    Inherits MelreDorQuery(Of commission_payments_jobcard)
    
    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub
    
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of commission_payments_jobcard)
        Dim q As New commission_payments_jobcard_qry(ddx)
        Call q.Run()
        Return q.List
    End Function

End Class
End Namespace
