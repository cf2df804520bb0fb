' Finds the client server whose SERVERID matches the request code ignoring case. It returns the
' first match or, if there is none, a new record carrying that code.
Imports melredor.DD
Namespace App
Public Class Si_Client_Server
    Inherits melredor.DD.App.Si_Client_Server

    Shared Function ForRequestCode(ddx As MelreDorContext, reqcode As String) As Si_Client_Server
        Dim p As Si_Client_Server
        Dim q As New MelreDorQuery(Of Si_Client_Server)(ddx)
        q.addWhereStringInsensitive("SERVERID", reqcode)
        q.Run()
        If q.List.Count = 0 Then
            p = New Si_Client_Server
            p._ddx = ddx
            p.__forceInsert = True
            p.serverid = reqcode
        Else
            p = q.List(0)
        End If
        Return p
    End Function

End Class
End Namespace
