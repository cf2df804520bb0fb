' Two query classes, one for stock adjustment lookup rows and one for their detail rows, each
' switch on _readonly_fast_mode at construction and offer a shared All that builds the query, runs
' it and returns its list.
Imports FirebirdSql.Data.FirebirdClient

Namespace Queries

  Public Class stock_adjustment_detail_lookup_qry
    Inherits MelreDorQuery(Of stock_adjustment_detail_lookup)

    Public Sub New(ddx As MelreDorContext)
      MyBase.New(ddx)
      ' This is set after the base constructor has returned, so it overrides any value the base
      ' assigned.
      _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_adjustment_detail_lookup)
      Dim qry = New stock_adjustment_detail_lookup_qry(ddx)
      ' Run must be called before List is read; All returns the list produced by that single run.
      qry.Run()
      Return qry.List
    End Function

  End Class

  Public Class stock_adjustment_lookup_qry
    Inherits MelreDorQuery(Of stock_adjustment_lookup)

    Public Sub New(ddx As MelreDorContext)
      MyBase.New(ddx)
      _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_adjustment_lookup)
      Dim qry = New stock_adjustment_lookup_qry(ddx)
      qry.Run()
      Return qry.List
    End Function

  End Class

End Namespace
