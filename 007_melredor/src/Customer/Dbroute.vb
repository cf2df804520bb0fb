' Route entity with a find-or-create lookup by description, transported by that same description.
Imports DDbase
Imports DataSchema

Namespace Customer
Public Class Dbroute
    Inherits melredor.DD.Customer.Dbroute
    Implements ITransportable

    ''' <summary>
    ''' Matches the description ignoring case and returns the first hit. When nothing matches, it
    ''' saves and returns a new route carrying the name exactly as given.
    ''' </summary>
    Public Shared Function forName(ByVal ddx As MelreDorContext, ByVal name As String) As Dbroute
        Dim Q As New MelreDorQuery(Of Dbroute)(ddx)
        Q.addWhereStringInsensitive("description", name)
        Q.Run()
        If Q.List.Count = 0 Then
            forName = New Dbroute
            forName.description = name
            ddx.BeginSave()
            ddx.Save(forName)
            ddx.EndSave()
        Else
            forName = Q.List.First
        End If
    End Function


	''' <summary>
	''' The description serves as the transport ID, the same column GetLocalIDByTransportID
	''' searches.
	''' </summary>
	Public Function TransportID() As String Implements ITransportable.TransportID
		Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Dbroute)(ddx, id, "description")
    End Function
End Class
End Namespace
