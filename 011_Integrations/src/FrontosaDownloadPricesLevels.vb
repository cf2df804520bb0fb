' Downloads the supplier's price and stock JSON to levels.json in the shared temp directory,
' deserializes it, and fills SharedData.PriceAvail with one PricelistItem per product, keyed by
' its trimmed, upper-cased code. The stock quantity comes from the qty field that matches the
' configured branch setting. Other tasks share the same FrontosaPricelistImportWS object and read
' the dictionary this task fills. Download progress is passed on through ReportProgress.
Imports AppCore
Imports melredor

Public Class FrontosaDownloadPricesLevels
	Inherits MaintenanceBase

	Public Property SharedData As FrontosaPricelistImportWS

	Public Overrides ReadOnly Property TaskName As String
		Get
			Return "Downloading Prices/Levels"
		End Get
	End Property


	Public Overrides Sub Run(ddx As MelreDorContext)

		Dim json_file As String = IO.Path.Combine(Me.SharedData.tmpdir, "levels.json")
		Dim wc As New siWebRestClient
		ReportProgress(0, "Downloading File")
		AddHandler wc.Progress, Sub(tperc As Integer, status As String)
			ReportProgress(tperc, status)
		End Sub
		Dim url As String = Me.SharedData.StockPriceURL
		wc.cts = TaskController.cts
		wc.DownloadToFile(url, json_file, "application/json")

		Dim stklist As Frontosa_stock
		Dim json As String
		Try
			json = IO.File.ReadAllText(json_file)
			stklist = AppCore.DataTransfer.DeSerializeJson(Of Frontosa_stock)(json)
		Catch ex As Exception
			Throw New InvalidBizException("Could not understand stock info", ex)
		End Try
		' A non-empty notice stops the task with that text as the message, before any item is
		' stored.
		If Not String.IsNullOrEmpty(stklist.notice) Then
			Throw New InvalidBizException(stklist.notice)
		End If

		Dim total_count As Integer = stklist.items.Count
		Dim proc_count As Integer = 0

		Dim branch As String = ddx.Config.getConfigStr("integrate.frontosa.branch", True)

		ReportProgress(99, "Interpreting...")

		For Each flistitem In stklist.items

			' Cancelling ends the loop early without an error, so only the items read so far are
			' stored.
			If TaskController.CancellationRequested = True Then
				Exit For
			End If

			Dim prod_code As String = flistitem.code
			' Codes are normalised so that " ab1 " and "AB1" map to the same key.
			prod_code = prod_code.Trim.ToUpper

			Dim item As New PricelistItem
			item.ProductCode = prod_code
			item.ListPrice = flistitem.price
			' Only "cpt", "els" and "jhb" are matched, case-sensitively, so any other branch value
			' leaves StockQty unset. Convert.ToInt32 rounds a decimal to the nearest even number,
			' so 2.5 becomes 2 and 3.5 becomes 4.
			If branch = "cpt" Then item.StockQty = Convert.ToInt32(flistitem.qty_cpt)
			If branch = "els" Then item.StockQty = Convert.ToInt32(flistitem.qty_els)
			If branch = "jhb" Then item.StockQty = Convert.ToInt32(flistitem.qty_jhb)
			item.HasStock = item.StockQty > 0
			SharedData.PriceAvail(prod_code) = item
		Next

	End Sub

End Class
