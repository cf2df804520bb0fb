Imports Microsoft.Extensions.Configuration

''' <summary>
''' Reads an .ini file ([section] and key=value lines). Keys may hold dots, as in
''' server.broadcast.enabled.
''' </summary>
Public Class IniParser
    Private ReadOnly _root As IConfigurationRoot

    Public Sub New(fn As String)
        _root = New ConfigurationBuilder().AddIniFile(fn).Build()
    End Sub

    ''' <summary>
    ''' Nothing when the section or key is missing.
    ''' </summary>
    Public Function GetSetting(section As String, key As String) As String
        Return _root(section & ":" & key)
    End Function
End Class
