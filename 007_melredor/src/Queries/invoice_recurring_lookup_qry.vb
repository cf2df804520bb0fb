' Read-only query over invoice_recurring_lookup rows, built on a context and run through one
' shared helper.
Namespace Queries
Public Class invoice_recurring_lookup_qry
    Inherits MelreDorQuery(Of invoice_recurring_lookup)

    Public Sub New(ddx As MelreDorContext)
        ' Call base constructor
        MyBase.New(ddx)

        ' This class is read-only only
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Each call constructs a new query and runs it before reading List, so the list is returned
    ''' only after Run.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of invoice_recurring_lookup)
        Dim q As New invoice_recurring_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function
End Class
End Namespace
