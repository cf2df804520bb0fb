' Identifies service contracts across systems by their description. TransportID returns the
' description, and GetLocalIDByTransportID looks up the local record by that same column, so
' descriptions need to be distinct.
Namespace Customer
Public Class Db_Service_Contract : Inherits DD.Customer.Db_Service_Contract
    Implements ITransportable

    Public Function TransportID() As String Implements ITransportable.TransportID
        'Unique ID for transport
        Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Db_Service_Contract)(ddx, id, "description")
    End Function


End Class
End Namespace
