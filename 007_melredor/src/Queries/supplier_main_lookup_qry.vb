Namespace Queries

''' <summary>
''' Query over supplier_main_lookup rows, opened in read-only fast mode like the other lookup queries here.
''' </summary>
Public Class supplier_main_lookup_qry
    Inherits MelreDorQuery(Of supplier_main_lookup)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

End Class

End Namespace
