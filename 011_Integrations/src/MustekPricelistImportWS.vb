' Downloads the supplier's stock feed as CSV and turns each row into a PricelistItem for the
' shared import pipeline. GetScheduleData pairs a new instance with the config keys used for
' auto-sync. The constructor checks and reads the integrate.mustek settings. The ParseFile handler
' runs when the base raises that event with the downloaded file's path. Good rows are queued on
' ItemsToImport, and bad rows are noted and skipped.
Imports melredor

Public Class MustekPricelistImportWS
    Inherits PricelistImportWSBase

    ''' <summary>
    ''' Builds a fresh importer, so the constructor's checks run here too and a missing setting
    ''' throws before any schedule data is returned.
    ''' </summary>
    Public Shared Function GetScheduleData(ddx As MelreDorContext) As SupplierWS.ScheduledPricelistImportData
        Return New SupplierWS.ScheduledPricelistImportData With {
            .import = New MustekPricelistImportWS(ddx),
            .configkey_autosync_enabled = "integrate.mustek.autosync_enabled",
            .configkey_autosync_last = "integrate.mustek.autosync_last"
            }
    End Function
    Public Sub New(ddx As MelreDorContext)
        If ddx.Config.getConfigInt("integrate.mustek.supplierno") = 0 Then Throw New InvalidBizException("Mustek Supplier Required")
        If ddx.Config.getConfigInt("integrate.mustek.stgroupno") = 0 Then Throw New InvalidBizException("Mustek Group Required")
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.mustek.apitoken", True)) Then Throw New InvalidBizException("Mustek API Token Required")

        supplierno = ddx.Config.getConfigInt("integrate.mustek.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.mustek.stgroupno")
        ' The token travels as a query parameter, so BearerToken stays Nothing and the download
        ' sends no Authorization header.
        PricelistURL = $"https://api.mustek.co.za/Customer/ItemsStock.ashx?CustomerToken={ddx.Config.getConfigStr("integrate.mustek.apitoken", True)}"
        ImportImages = ddx.Config.getConfigBool("integrate.mustek.import_images", True)
        MarkDiscontinued = ddx.Config.getConfigBool("integrate.mustek.mark_missing_discontinued", True)
    End Sub

    ''' <summary>
    ''' Although the parameter is named xmlfn, the file is read as CSV with fixed column positions
    ''' zero to nine. A row with fewer columns throws KeyNotFoundException and is only noted.
    ''' </summary>
    Private Sub MustekPricelistImportWS_ParseFile(xmlfn As String) Handles Me.ParseFile
        ' Holds the stock codes seen so far in this parse. The first row for a code wins, and
        ' later rows with that code are dropped.
        Dim stocknos As New HashSet(Of String)

        Dim CSVProvider As New TableFileImport_CSVProvider
        AddHandler CSVProvider.Row, Sub(csv As Dictionary(Of Integer, String))
                                        Try
                                            Dim stockno = csv(0)
                                            Dim prodname = csv(1)

                                            Dim price = csv(2)
                                            Dim stock = csv(3)
                                            Dim category = csv(4)
                                            Dim photolink = csv(5)
                                            Dim catreally = csv(6)
                                            Dim model = csv(7)
                                            Dim EAN = csv(8)
                                            Dim stockqty = csv(9)
                                            'Stock
                                            Dim stkq As Integer = 0
                                            ' An empty or non-numeric quantity leaves stkq at 0,
                                            ' so the item imports with HasStock False.
                                            Integer.TryParse(stockqty, stkq)
                                            ' Discontinued rows return before their code is
                                            ' recorded, so a later row with the same code is still
                                            ' imported.
                                            If catreally = "Discontinued" Then Return
                                            If stocknos.Contains(stockno) Then
                                                Return
                                            End If
                                            ' The code is recorded before the price is parsed, so
                                            ' a row whose price fails still blocks later
                                            ' duplicates of that code.
                                            stocknos.Add(stockno)
                                            Dim pp As New PricelistItem
                                            pp.ProductCode = stockno
                                            pp.ProductName = prodname
                                            pp.Barcode = EAN
                                            pp.Model = model
                                            pp.Category.Add(category)
                                            pp.StockQty = stkq
                                            pp.HasStock = pp.StockQty > 0
                                            ' The price is parsed with the invariant culture, so a
                                            ' dot is its decimal separator. An empty or unreadable
                                            ' price throws into the handler below, and the row is
                                            ' skipped.
                                            pp.ListPrice = Decimal.Parse(price, System.Globalization.CultureInfo.InvariantCulture)
                                            ' Only links containing http are kept; any other value
                                            ' leaves the item with no image URL.
                                            If photolink.Contains("http") Then pp.imageURLs.Add(photolink)
                                            Me.ItemsToImport.Enqueue(pp)
                                        Catch ex As Exception
                                            Try

                                                ' The notice holds the error message and the row's
                                                ' values joined by commas. Only if building it fails
                                                ' is the exception itself stored.
                                                Notices.Add($"{ex.Message} - {String.Join(",", csv.Values)}")
                                            Catch ex2 As Exception
                                                Exceptions.Add(ex)
                                            End Try
                                        End Try
                                    End Sub
        CSVProvider.Parse(xmlfn, True)
    End Sub
End Class
