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

	''' <summary>
	''' Uploads the day's files to the SFTP home folder, then records the day as exported, as
	''' NordeNorFTP does: a day that fails or is cancelled is sent again on the next run.
	''' </summary>
	Public Overrides Sub Run(ddx As MelreDorContext)
		Dim Host = ddx.Config.getConfigStr("integrate.zenriren.ftp.host", True)
		Dim Port = ddx.Config.getConfigInt("integrate.zenriren.ftp.port")
		If String.IsNullOrEmpty(Host) Then Throw New InvalidBizException("SFTP host required")
		Using client As New Renci.SshNet.SftpClient(Host, Port, main.FTPusername, main.FTPpassword)
			client.Connect()
			Dim i = 0
			For Each fn In main.files
				Dim fi As New IO.FileInfo(fn)
				ReportTaskProgressNonPerc(main.files.Count, i, String.Format("Uploading:{0} {1}kb", fi.Name, bytesToKilobytes(fi.Length)))
				Using fs = fi.OpenRead()
					client.UploadFile(fs, fi.Name, True)
				End Using
				i += 1
				If CancellationRequested Then Exit For
			Next
			client.Disconnect()
		End Using
		If CancellationRequested Then Exit Sub

		Dim et = App.Core_Brisavex_Entitytype.ZallevikDatesExportedFor(ddx)
		Dim pub = New App.Core_Brisavex_Publish
		pub.entityno = et.entityno
		pub.local_id = AppCore.Utils.Date2Int(main.datum)
		ddx.Save(pub)
	End Sub
   
End Class

End Namespace
