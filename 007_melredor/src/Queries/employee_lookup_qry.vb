' Defines a second employee lookup query that sets the read-only fast mode flag, runs the
' employee_lookup row definition and returns all rows as a binding list.
Namespace Queries

Public Class employee_lookup_qry
    Inherits MelreDorQuery(Of employee_lookup)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of employee_lookup)
        Dim q As New employee_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function

End Class

End Namespace
