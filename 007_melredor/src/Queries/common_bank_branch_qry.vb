' Loads every bank-branch row. The constructor sets the base query's read-only fast mode flag, and
' All creates a query, runs it and returns its List.
Namespace Queries
Public Class common_bank_branch_qry
    Inherits MelreDorQuery(Of common_bank_branch)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Return all records.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of common_bank_branch)
        With New common_bank_branch_qry(ddx)
            .Run()
            Return .List
        End With
    End Function
End Class
End Namespace
