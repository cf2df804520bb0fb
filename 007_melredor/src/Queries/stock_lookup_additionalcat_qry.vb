' Query type for stock_lookup_additionalcat rows: its constructor sets the base read-only
' fast-mode flag, and the shared All builds, runs and returns a fresh list.
Imports lib餃ooksrv.Data
Imports lib餃ooksrv.Data.DataControls

Namespace Queries
Public Class stock_lookup_additionalcat_qry
    Inherits MelreDorQuery(Of stock_lookup_additionalcat)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        Me._readonly_fast_mode = True
    End Sub

    Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_lookup_additionalcat)
        Dim qry As New stock_lookup_additionalcat_qry(ddx)
        qry.Run()
        Return qry.List

    End Function

End Class


End Namespace
