Imports DDbase
Imports ddwebservice.Utils
Imports DataSchema

Namespace Customer
Public Class Dbstatus2
    Inherits melredor.DD.Customer.Dbstatus2
    Implements ITransportable

    ''' <summary>
    ''' Rejects a null or empty name, then returns the first case-insensitive description match.
    ''' Otherwise it saves and returns a new status holding the name as given.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, name As String) As Dbstatus2
        AssertIsNotNothingOrEmptyString(name)
        Dim Q As New MelreDorQuery(Of Dbstatus2)(ddx)
        Q.addWhereStringInsensitive("description", name)
        Q.Run()
        If Q.List.Count = 0 Then
            forName = New Dbstatus2
            forName.description = name
            ddx.BeginSave()
            ddx.Save(forName)
            ddx.EndSave()
        Else
            forName = Q.List(0)
        End If
    End Function

    ''' <summary>
    ''' The transport ID is the description, matching the column used by GetLocalIDByTransportID.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Dbstatus2)(ddx, id, "description")
    End Function
End Class
End Namespace
