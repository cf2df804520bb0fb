Imports Microsoft.Extensions.Configuration

''' <summary>
''' Section [install] of install.ini in the sibackend folder under CommonApplicationData: the
''' settings every part reads (the Firebird SYSDBA password among them). Read again on each call.
''' </summary>
Public Class InstallSettings

    Public Shared ReadOnly Property FilePath As String
        Get
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "sibackend", "install.ini")
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the file or the key is missing.
    ''' </summary>
    Public Shared Function GetValue(key As String) As String
        If Not IO.File.Exists(FilePath) Then Return Nothing
        Dim root As IConfigurationRoot = New ConfigurationBuilder().AddIniFile(FilePath).Build()
        Return root("install:" & key)
    End Function

    Public Shared Function FirebirdPassword() As String
        Dim s = GetValue("FirebirdPassword")
        If String.IsNullOrEmpty(s) Then Throw New Exception("Could not detect Firebird Password")
        Return s
    End Function

End Class
