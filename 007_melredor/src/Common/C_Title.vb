' Finds or creates titles by name, and identifies them across databases by the title text alone.
Namespace Common
Public Class C_Title
    Inherits melredor.DD.Common.C_Title
    Implements ITransportable


    ''' <summary>
    ''' Rejects a Nothing or empty name, then matches the trimmed name ignoring case. A missing
    ''' title is created and saved in its own save batch.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, name As String) As C_Title
        AssertIsNotNothingOrEmptyString(name)
        name = name.Trim()
        Dim ob As C_Title
        Dim q As MelreDorQuery(Of C_Title) = New MelreDorQuery(Of C_Title)(ddx)
        q.addWhereStringInsensitive("title", name)
        q.Run()
        If q.List.Count = 0 Then
            ob = New C_Title()
            ob.title = name
            ddx.BeginSave()
            ddx.Save(ob)
            ddx.EndSave()
        Else
            ob = q.List.Item(0)
        End If
        Return ob
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return title
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' The transported text is looked up in the title column.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of C_Title)(ddx, id, "title")
    End Function

End Class
End Namespace
