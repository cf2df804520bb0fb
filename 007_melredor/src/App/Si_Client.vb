' Loads or creates the client record for a customer and keeps its license statistics current.
' ForCustomer loads the record by customer number. If no record exists, it builds a new one
' flagged with __forceInsert. CustomerCode and Suspended read from the loaded customer.
' UpdateStatsForCustomer chains ForCustomer, UpdateStats and a save on one context.
Imports AppCore
Imports melredor.DD

Namespace App
Public Class Si_Client
    Inherits melredor.DD.App.Si_Client

    Shared Function ForCustomer(ddx As MelreDorContext, custno As Integer) As Si_Client
        Dim c As Si_Client
        Try
            c = ddx.Load(Of Si_Client)(custno)
        Catch ex As DatabaseNotFoundException
            c = New Si_Client
            c._ddx = ddx
            c.__forceInsert = True
            c.customerno = custno
        End Try
        Return c
    End Function

    ReadOnly Property CustomerCode() As String
        Get
            ' Without a context the customer cannot be loaded, so an empty code comes back
            ' instead.
            If _ddx Is Nothing Then
                Return ""
            End If
            Me.loadCustomer()
            Return Me.Customer.dbcode
        End Get
        'No setter for now
    End Property
    ReadOnly Property Suspended() As Boolean
        Get
            If _ddx Is Nothing Then
                Return False
            End If
            Me.loadCustomer()
            Return Me.Customer.is_suspended
        End Get
        'No setter for now
    End Property

    Sub UpdateStats()
        ' servercount counts this customer's active license rows, and fecount sums COMPUTERCOUNT
        ' over those same rows.
        Me.servercount = _ddx.getSQLvalue("SELECT count(*) FROM SI_LICENSE WHERE CUSTOMERNO = @custno AND IS_ACTIVE=1", New With {.custno = Me.customerno})
        Me.fecount = _ddx.getSQLvalue("SELECT sum(COMPUTERCOUNT) FROM SI_LICENSE WHERE CUSTOMERNO = @custno AND IS_ACTIVE=1", New With {.custno = Me.customerno})
    End Sub

    Shared Sub UpdateStatsForCustomer(ddx As MelreDorContext, custno As Integer)
        Dim oo = ForCustomer(ddx, custno)
        oo.UpdateStats()
        ddx.Save(oo)
    End Sub

End Class
End Namespace
