' Links a service contract to a stock group, giving a display text for the group and a lookup by
' contract and group number.
Namespace Customer
Public Class Db_Srvce_Contract_Stockgroup
    Inherits DD.Customer.Db_Srvce_Contract_Stockgroup

    Public ReadOnly Property GroupDescription As String
        Get
            ' Returns an empty string when there is no group number or no context; otherwise it
            ' loads the stock group and returns its display_text.
            If stockgroupno.HasValue AndAlso Me._ddx IsNot Nothing Then
                loadStockgroup()
                Return Stockgroup.display_text
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Returns the first row matching both numbers, or Nothing; further duplicates are ignored.
    ''' </summary>
    Public Shared Function Find(ddx As MelreDorContext, contractno As Integer, stgroupno As Integer) As Db_Srvce_Contract_Stockgroup
        Dim qry = New MelreDorQuery(Of Db_Srvce_Contract_Stockgroup)(ddx)

        qry.AddWhere("service_contractno", contractno)
        qry.AddWhere("stockgroupno", stgroupno)

        qry.Run()
        If qry.List.Count > 0 Then
            Return qry.List(0)
        End If
        Return Nothing
    End Function
End Class


End Namespace
