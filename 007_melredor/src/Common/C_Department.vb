' Gives departments a transport identity, which is the department name itself.
Namespace Common
Public Class C_Department
    Inherits DD.Common.C_Department
    Implements ITransportable

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return department
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' Finds the local ID of the row whose department column equals the incoming ID.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of C_Department)(ddx, id, "department")
    End Function
End Class
End Namespace
