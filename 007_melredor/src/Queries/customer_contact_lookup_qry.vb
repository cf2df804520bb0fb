' Runs the customer_contact_lookup query: All creates the query on a context, calls Run and
' returns its List, with the flag set at construction before Run.
Imports melredor.Extensions
Imports FirebirdSql.Data.FirebirdClient
Imports ServiceStack.Text


Namespace Queries

Public Class customer_contact_lookup_qry : Inherits MelreDorQuery(Of customer_contact_lookup)
     Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True 
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of customer_contact_lookup)
        Dim qry As New customer_contact_lookup_qry(ddx)
        qry.Run()
        Return qry.List        
    End Function    

End Class


End Namespace
