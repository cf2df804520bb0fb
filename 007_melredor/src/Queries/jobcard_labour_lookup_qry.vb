' Same pattern for jobcard_labour_lookup rows: All constructs the query, calls Run, then returns
' the resulting List.
Namespace Queries

    Public Class jobcard_labour_lookup_qry
        Inherits MelreDorQuery(Of jobcard_labour_lookup)

        Public Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            _readonly_fast_mode = True
        End Sub

        Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of jobcard_labour_lookup)
            Dim s = New jobcard_labour_lookup_qry(ddx)
            s.Run()
            ' List is read only after Run, and each All call builds and runs a new query instance.
            Return s.List
        End Function

    End Class

End Namespace
