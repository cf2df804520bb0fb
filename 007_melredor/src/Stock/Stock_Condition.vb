' Identifies a condition across systems by its code. TransportID exports the code, and
' GetLocalIDByTransportID resolves an incoming code back to the local ID through a lookup on the
' code column.
Namespace Stock
Public Class Stock_Condition
    Inherits DD.Stock.Stock_Condition
    Implements ITransportable

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return Me.code
    End Function
    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Stock_Condition)(ddx, id, "code")
    End Function

End Class
End Namespace
