' Loads every common_country_ext row. The constructor sets the base query's read-only fast mode
' flag, and All creates a query, runs it and returns its List.
Namespace Queries
Public Class common_country_ext_qry
    Inherits MelreDorQuery(Of common_country_ext)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Return all records.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of common_country_ext)
        With New common_country_ext_qry(ddx)
            .Run()
            Return .List
        End With
    End Function

End Class
End Namespace
