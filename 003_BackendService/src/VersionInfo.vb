''' <summary>
''' Build stamp read once at load: the assembly file's last write time and the assembly version,
''' formatted as day, abbreviated month, year and 24-hour time, then the version in parentheses.
''' </summary>
Module VersionInfo
	Public ReadOnly BuildDate As DateTime = IO.File.GetLastWriteTime(GetType(VersionInfo).Assembly.Location)
	Public ReadOnly BuildVersion As System.Version = GetType(VersionInfo).Assembly.GetName().Version

	Public ReadOnly Property BuildString As String
    Get
			Return String.Format("{0:dd MMM yyyy HH:mm} ({1})", BuildDate, BuildVersion)
		End Get
	End Property
End Module
