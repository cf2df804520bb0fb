' Downloads the supplier's web-link JSON to weblinks.json in the shared temp directory,
' deserializes it, and stores each link item in SharedData.ProductLink under its trimmed,
' upper-cased code. It uses the same shared state object and the same code normalisation as the
' price task, so later tasks can match links to prices by code.
Imports AppCore
Imports melredor
Imports Newtonsoft.Json

Public Class FrontosaDownloadProductWebLinks
	Inherits MaintenanceBase

	Public Property SharedData As FrontosaPricelistImportWS

	Public Overrides ReadOnly Property TaskName As String
		Get
			Return "Downloading Web Links"
		End Get
	End Property


	Public Overrides Sub Run(ddx As MelreDorContext)

		Dim json_file As String = IO.Path.Combine(Me.SharedData.tmpdir, "weblinks.json")
		Dim wc As New siWebRestClient
		ReportProgress(0, "Downloading File")
		AddHandler wc.Progress, Sub(tperc As Integer, status As String)
			ReportProgress(tperc, status)
		End Sub
		Dim url As String = Me.SharedData.LinksURL
		wc.cts = TaskController.cts
		wc.DownloadToFile(url, json_file, "application/json")

		Dim result As Frontosa_links
		Dim json As String
		Try
			json = IO.File.ReadAllText(json_file)
			result = AppCore.DataTransfer.DeSerializeJson(Of Frontosa_links)(json)
		Catch ex As Exception
			Throw New InvalidBizException("Could not understand web links", ex)
		End Try

		Dim total_count As Integer = result.items.Count
		Dim proc_count As Integer = 0

		Dim branch As String = ddx.Config.getConfigStr("integrate.frontosa.branch", True)

		ReportProgress(99, "Interpreting...")

		For Each item As Frontosa_links.Item In result.items

			' Cancelling ends the loop without an error, so ProductLink holds only the links read
			' so far.
			If TaskController.CancellationRequested = True Then
				Exit For
			End If

			Dim prod_code As String = item.code
			prod_code = prod_code.Trim.ToUpper

			SharedData.ProductLink(prod_code) = item
		Next

	End Sub

End Class
