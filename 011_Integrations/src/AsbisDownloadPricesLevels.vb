' Downloads the price and stock XML into the shared importer's temp directory and turns each PRICE
' element into a PricelistItem. The items are stored in the importer's PriceAvail dictionary under
' the trimmed, upper-cased WIC. AsbisPricelistImportWS places this task at the head of its task
' list and later merges these entries into catalog items by the same key. SharedData must be
' assigned before Run, because it supplies the directory and URL and receives the results.
Imports AppCore
Imports System.IO

Public Class AsbisDownloadPricesLevels
    Inherits melreDor.MaintenanceBase

    Public Property SharedData As AsbisPricelistImportWS

    Public Overrides Sub Run(ddx As melreDor.MelreDorContext)
        Dim txpriceLoc As String = Path.Combine(SharedData.tmpdir, "levels.xml")
        Dim web As New siWebRestClient()
        ReportProgress(0, "Downloading File")
        AddHandler web.Progress, AddressOf web_Progress
        Dim tprice As String = SharedData.PriceStockURL
        ' The download shares the controller's cancellation source, so cancelling the task also
        ' stops the transfer.
        web.cts = TaskController.cts
        web.DownloadToFile(tprice, txpriceLoc, "text/xml")
        Dim xdatadoc As XElement
        ' Any load failure, whatever its cause, is reported as one business error that mentions
        ' credentials. The original exception is not attached.
        Try
            xdatadoc = XElement.Load(txpriceLoc)
        Catch ex As Exception
            Throw New melreDor.InvalidBizException("Could not parse XML file - Possible reason incorrect username/password")
        End Try


        '<ITEM><WIC>LE-VS1E2</WIC><AVAIL>10</AVAIL>
        '<MY_PRICE>1417.60</MY_PRICE>
        '<RETAIL_PRICE>1420.00</RETAIL_PRICE>
        '<DESCRIPTION>Lexmark VS1E2</DESCRIPTION>
        '<WARRANTYTERM>12M</WARRANTYTERM>
        '<EAN>0734646068508</EAN></ITEM>


        Dim tc As Integer = xdatadoc.Descendants("PRICE").Count
        Dim idx As Integer = 0
        ReportProgress(99, "Interpreting...")
        ' The loop stops early on cancellation, which can leave PriceAvail only partly filled.
        For Each element As XElement In xdatadoc.Descendants("PRICE")
            If Me.TaskController.CancellationRequested Then Exit For
            Dim wic As String = element.Element("WIC")
            Dim descr As String = element.Element("DESCRIPTION")
            Dim avail As String = element.Element("AVAIL")
            Dim qty As Integer = Utils.ExtractNumber(avail)
            Dim myprice As Decimal = 0
            Dim tx1 As XElement = element.Element("MY_PRICE")
            If tx1 IsNot Nothing Then
                If tx1.Value IsNot Nothing Then
                    ' Parsing uses the invariant culture, and text that does not parse gives 0.
                    If Decimal.TryParse(tx1.Value, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, myprice) = False Then myprice = 0
                End If

            End If
            Dim retailprice As Decimal = 0
            tx1 = element.Element("RETAIL_PRICE")
            If tx1 IsNot Nothing Then
                If tx1.Value IsNot Nothing Then
                    If Decimal.TryParse(tx1.Value, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, retailprice) = False Then retailprice = 0
                End If

            End If
            Dim wt As String = element.Element("WARRANTYTERM")
            Dim ean As String = element.Element("EAN")
            If ean Is Nothing OrElse String.IsNullOrEmpty(ean) Then ean = wic
            Dim months As Integer = Utils.ExtractNumber(wt)
            Dim hasstock As Boolean = False
            ' Stock counts as present only for a positive quantity, so a zero or an unparsed
            ' availability both mean out of stock.
            If qty > 0 Then hasstock = True Else hasstock = False
            ' The key is normalised the same way the importer normalises ProductCode, so lookups
            ' match. A missing WIC element throws here.
            wic = wic.Trim.ToUpper
            Dim px As New PricelistItem()
            px.ProductCode = wic
            px.HasStock = hasstock
            px.StockQty = qty
            px.ListPrice = myprice
            px.RecommendedRetailPrice = retailprice
            px.WarrantyInMonths = months
            ' A repeated WIC overwrites the earlier entry.
            SharedData.PriceAvail(wic) = px
        Next
    End Sub

    ''' <summary>
    ''' Forwards the web client's download progress to this task's progress report.
    ''' </summary>
    Private Sub web_Progress(tperc As Integer, status As String)
        ReportProgress(tperc, status)
    End Sub

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Downloading Prices/Levels"
        End Get
    End Property
End Class
