Imports FirebirdSql.Data.Services

''' <summary>
''' Version and server mode (Super, SuperClassic, Classic) of the Firebird server the backend uses,
''' for ServerInfo.FirebirdVersion and FirebirdMode. Nothing when the server cannot be asked.
''' </summary>
Public Module FirebirdServerInfo
    Public Function Version(cs As FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder) As String
        Try
            Dim props As New FbServerProperties(Nothing)
            props.ConnectionString = cs.ToString
            Return props.GetServerVersion()
        Catch ex As Exception
            LogException(ex, "Firebird server version")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The ServerMode line of the server's firebird.conf; Super when the line is commented out.
    ''' </summary>
    Public Function Mode(cs As FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder) As String
        Try
            Dim props As New FbServerProperties(Nothing)
            props.ConnectionString = cs.ToString
            Dim conf = IO.Path.Combine(props.GetRootDirectory(), "firebird.conf")
            Dim result = "Super"
            For Each line In IO.File.ReadLines(conf)
                Dim l = line.Trim
                If l.StartsWith("ServerMode", StringComparison.OrdinalIgnoreCase) AndAlso l.Contains("=") Then
                    result = l.Substring(l.IndexOf("=") + 1).Trim
                End If
            Next
            Return result
        Catch ex As Exception
            LogException(ex, "Firebird server mode")
            Return Nothing
        End Try
    End Function
End Module
