' Loads every common_unassoc_images row through a context: the constructor sets the inherited fast
' read-only flag, and All builds, runs and returns the list.
Namespace Queries
Public Class common_unassoc_images_qry
    Inherits MelreDorQuery(Of common_unassoc_images)
    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of common_unassoc_images)
        Dim tmp As New common_unassoc_images_qry(ddx)
        tmp.Run()
        Return tmp.List
    End Function
End Class
End Namespace
