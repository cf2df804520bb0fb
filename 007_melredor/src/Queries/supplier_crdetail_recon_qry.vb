' Queries supplier_crdetail_recon rows in read-only fast mode, with no parameters.
Namespace Queries
Public Class supplier_crdetail_recon_qry
    Inherits MelreDorQuery(Of supplier_crdetail_recon)
    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub
    ''' <summary>
    ''' Builds the query, runs it and returns its List, so callers never hold the query object.
    ''' </summary>
    Public Overloads Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of supplier_crdetail_recon)
        Dim q As New supplier_crdetail_recon_qry(ddx)
        q.Run()
        Return q.List
    End Function
End Class
End Namespace
