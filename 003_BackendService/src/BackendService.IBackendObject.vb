''' <summary>
''' Exposes a backend's license and settings, and saves a newly supplied license code and file.
''' </summary>
Public Interface IBackendObject
	Property License() As AppCore.License
	Property Settings As BackendSettings

	Sub SaveNewLicense(ByVal newliccode As String, ByVal newlicfile As String)

End Interface
