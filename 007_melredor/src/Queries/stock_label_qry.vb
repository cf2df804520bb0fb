' Query wrapper for stock_label rows that sets the read-only flag at construction; its All builds
' a query, runs it and returns the loaded List in one call.
Imports melredor.Components
Imports melredor.Options

Namespace Queries
    Public Class stock_label_qry
        Inherits MelreDorQuery(Of stock_label)

        Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            _readonly_fast_mode = True
        End Sub

        Public Shared Shadows Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_label)
            Dim qry As New stock_label_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class
End Namespace
