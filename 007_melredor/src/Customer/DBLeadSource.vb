Imports MelreDorExtension3


Namespace Customer
''' <summary>
''' Adds a get-or-create lookup by description to the generated lead-source record, and makes the
''' record transportable with its description as the transport identity.
''' </summary>
Public Class Dbleadsource
    Inherits melredor.DD.Customer.Dbleadsource
    Implements ITransportable

    ''' <summary>
    ''' No assertion runs on the name here. A case-insensitive match returns the first hit;
    ''' otherwise a record with this description is created and saved in its own batch.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, ByVal name As String) As Dbleadsource
        Dim df As Dbleadsource
        Dim q As New MelreDorQuery(Of Dbleadsource)(ddx)
        q.addWhereStringInsensitive("description", name)
        q.Run()
        If q.List.Count = 0 Then
            df = New Dbleadsource
            df.description = name
            ddx.BeginSave(False, False, Nothing, Nothing)
            ddx.Save(df)
            ddx.EndSave(False)
        Else
            df = q.List.First
        End If
        Return df
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
       Return Me.description
    End Function

    ''' <summary>
    ''' Resolves a transport ID through the description column, the inverse of TransportID.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ByVal ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Dbleadsource)(ddx, id, "description")
    End Function
End Class
End Namespace
