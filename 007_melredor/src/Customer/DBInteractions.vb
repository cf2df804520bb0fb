' Adds a get-or-create lookup by description to the generated interactions record, and makes the
' record transportable with its description as the transport identity.
Imports MelreDorExtension3


Namespace Customer
Public Class Dbinteractions
    Inherits melredor.DD.Customer.Dbinteractions
    Implements ITransportable

    Public Shared Function forName(ddx As MelreDorContext, ByVal name As String) As Dbinteractions
        ' The name is asserted non-empty before it is used as a filter or as a new description.
        AssertIsNotNothingOrEmptyString(name)
        Dim df As Dbinteractions
        Dim q As New MelreDorQuery(Of Dbinteractions)(ddx)
        q.addWhereStringInsensitive("description", name)
        q.Run()
        ' If no case-insensitive match is found, a record is created and saved in a separate
        ' batch. Otherwise the first match is returned.
        If q.List.Count = 0 Then
            df = New Dbinteractions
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
    ''' Turns a transport ID back into a local key by matching it against the description column.
    ''' This is the inverse of TransportID.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ByVal ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Dbinteractions)(ddx, id, "description")
    End Function
End Class
End Namespace
