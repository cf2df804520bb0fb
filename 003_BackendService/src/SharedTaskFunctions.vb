' Helpers shared by tasks: an update check against a remote server, and the rule that turns a
' database description into a file-safe name.
Imports AppCore, AppCore.Utils
Imports melredor, melredor.data
Imports ServiceStack, ServiceStack.Text, System.Text, BackendServiceClient

Public Class SharedTaskFunctions

    Public Shared Function CheckProgramUpdate() As ProgramUpdateInfo

        ' Falls back to the built-in update server only when the UpdateServerUrl setting is
        ' Nothing.
        Dim url As String = String.Format("{0}/updatecheck.php?version={1}", If(InstallSettings.GetValue("UpdateServerUrl"), "http://update.example"), VersionInfo.BuildVersion.ToString)
        Dim data As String = GetWebPageAsString(url, 5, Nothing, 0)

        Dim result As ProgramUpdateInfo = JsonSerializer.DeserializeFromString(Of ProgramUpdateInfo)(data)
        ' The ISO build date string is parsed as local time.
        result.build_date = Date.Parse(result.build_date_isostring, Nothing, System.Globalization.DateTimeStyles.AssumeLocal)
        Return result
    End Function

    Public Shared Function _database_name_sanitize(dbname As String) As String
        ' Before Name2Filename, "My Shop/North" becomes "My_Shop-North". The result is then
        ' lowercased, so descriptions differing only in case give the same name.
        dbname = dbname.Replace(" ", "_")
        dbname = dbname.Replace("/", "-")
        dbname = dbname.Replace("\", "-")
        dbname = Name2Filename(dbname)
        dbname = dbname.ToLowerInvariant
        Return dbname
    End Function
End Class
