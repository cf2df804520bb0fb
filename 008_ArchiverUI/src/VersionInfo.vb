Module VersionInfo
    ''' <summary>
    ''' The time the program file was written, shown in the window title.
    ''' </summary>
    Public ReadOnly BuildDate As DateTime = IO.File.GetLastWriteTime(GetType(VersionInfo).Assembly.Location)
End Module
