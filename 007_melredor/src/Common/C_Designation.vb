' Gives designations a transport identity, which is the designation text itself.
Namespace Common
Public Class C_Designation
    Inherits DD.Common.C_Designation
    Implements ITransportable

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return designation
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' Finds the local ID of the row whose designation column equals the incoming ID.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of C_Designation)(ddx, id, "designation")
    End Function
End Class
End Namespace
