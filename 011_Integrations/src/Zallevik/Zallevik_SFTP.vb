Imports melredor

Namespace Zallevik

Public Class Zallevik_SFTP
Inherits MaintenanceBase
	
	Private main As ZallevikDay
	Public Overrides ReadOnly Property TaskName As String
		Get
			Return "SFTP Upload"
		End Get
	End Property
	
    Public Sub New(m As ZallevikDay)
    	main=m
    End Sub
    
	''' <summary>
	''' VB's / yields a Double that is rounded back to Long, so 1536 bytes gives 2, not 1.
	''' </summary>
	Private Function bytesToKilobytes(bytes as long) As long
		return bytes / 1024
	End Function
   
End Class

End Namespace
