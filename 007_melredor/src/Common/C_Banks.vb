' Banks are identified by description. forName returns the first case-insensitive match or saves a
' new bank in its own save bracket. The same description is the transport ID, resolved back
' through a single-column lookup on "description".
Namespace Common
Public Class C_Banks
    Inherits melredor.DD.Common.C_Banks
    Implements ITransportable

    Shared Function forName(name As String, ddx As MelreDorContext) As C_Banks
        'check if exists
        Dim l As New MelreDorQuery(Of C_Banks)(ddx)
        l.addWhereStringInsensitive("description", name)
        l.Run()
        ' Names differing only in case return the same existing bank.
        If l.List.Count > 0 Then Return l.List(0)

        Dim b As New C_Banks
        b._ddx = ddx
        b.description = name
        ddx.BeginSave()
        ddx.Save(b)
        ddx.EndSave()
        Return b
    End Function

    Function TransportID() As String Implements ITransportable.TransportID
        Return description
    End Function

    Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of C_Banks)(ddx, id, "description")
    End Function
End Class
End Namespace
