' Fetches invoice_customer_lookup rows through a MelreDorContext. The constructor turns on the
' base's fast mode, and All builds, runs and returns the query in one call.
Option Strict Off
Option Explicit On

Imports FirebirdSql.Data.FirebirdClient

Namespace Queries

    Public Class invoice_customer_lookup_qry
        Inherits MelreDorQuery(Of invoice_customer_lookup)

        Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            Me._readonly_fast_mode = True
        End Sub

        ' ## First parameter (if selectable) on every query is the MelreDorContext
        Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of invoice_customer_lookup)
            ' Every call builds a fresh query object, runs it and returns its list.
            Dim qry As New invoice_customer_lookup_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class

End Namespace
