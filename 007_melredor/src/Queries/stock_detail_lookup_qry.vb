' Wraps a stock_detail_lookup query whose constructor sets _readonly_Fast_mode, with a shared
' helper that runs it and returns its list.
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports FirebirdSql.Data.FirebirdClient
Imports melredor.Entities

Namespace Queries
    Public Class stock_detail_lookup_qry
        Inherits MelreDorQuery(Of stock_detail_lookup)


        Public Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            _readonly_Fast_mode = True
        End Sub

        ''' <summary>
        ''' Run must complete before List is read.
        ''' </summary>
        Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_detail_lookup)
            Dim q As New stock_detail_lookup_qry(ddx)
            q.Run()
            Return q.List
         End Function

    End Class
End Namespace
