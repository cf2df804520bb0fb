Imports System.Runtime.CompilerServices

Module VersionInfo
Public ReadOnly BuildDate As DateTime

Public ReadOnly BuildVersion As Version

Public ReadOnly Property BuildString As String
    Get
        ' Day, short month, year and 24-hour time, then the version in parentheses.
        Return String.Format("{0:dd MMM yyyy HH:mm} ({1})", BuildDate, BuildVersion)
    End Get
End Property
End Module
