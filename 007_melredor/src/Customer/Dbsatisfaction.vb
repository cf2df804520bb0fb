' Satisfaction entity whose description is returned as its transport ID and looked up again
' through the description column.
Imports AppCore
Imports DataSchema
Imports ddwebservice.Utils

Namespace Customer
Public Class Dbsatisfaction
    Inherits melredor.DD.Customer.Dbsatisfaction
    Implements ITransportable

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Dbsatisfaction)(ddx, id, "description")
    End Function
End Class
End Namespace
