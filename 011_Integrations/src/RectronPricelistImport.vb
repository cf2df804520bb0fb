''' <summary>
''' Imports a supplier's XML price list into the shared import pipeline. The constructor checks the
''' required config and builds the feed URL from the user id. ParseFile turns each active ProductDto
''' into a PricelistItem and queues it for import. When ImportImages is set, each item is also
''' handed to an image-check task, inserted after the parse task, whose eight workers fetch each
''' product's image URL list and add it to the item. Once the loop ends, ParseFile marks the
''' checker's input as finished.
''' </summary>
Public Class RectronPricelistImportWS
    Inherits PricelistImportWSBase

    ''' <summary>
    ''' Factory used by the scheduler; it builds a new import, so a missing config value surfaces
    ''' here as the constructor's exception.
    ''' </summary>
    Public Shared Function GetScheduleData(ddx As melredor.MelreDorContext) As SupplierWS.ScheduledPricelistImportData
        Dim sd As New SupplierWS.ScheduledPricelistImportData
        sd.import = New RectronPricelistImportWS(ddx)
        sd.configkey_autosync_enabled = "integrate.rectron.autosync_enabled"
        sd.configkey_autosync_last = "integrate.rectron.autosync_last"
        Return sd
    End Function

    Public Property UserId As String


    Dim ImageChecker As New RectronPricelistImageCheck

    Public Sub New(ddx As melredor.MelreDorContext)

        ' A value of 0 is treated as unset, so supplier and group numbers must be non-zero.
        If ddx.Config.getConfigInt("integrate.rectron.supplierno") = 0 Then
            Throw New melredor.InvalidBizException("Supplier Required")
        End If
        If ddx.Config.getConfigInt("integrate.rectron.stgroupno") = 0 Then
            Throw New melredor.InvalidBizException("Group Required")
        End If
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.rectron.userid", True)) Then
            Throw New melredor.InvalidBizException("Client ID Required")
        End If
        UserId = ddx.Config.getConfigStr("integrate.rectron.userid", True)

        PricelistURL = String.Format("https://rctdatafeed.azurewebsites.net/xml/{0}/v1/Products", UserId)
        supplierno = ddx.Config.getConfigInt("integrate.rectron.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.rectron.stgroupno")

    End Sub

    ''' <summary>
    ''' Runs once the pipeline is built; the image checker is only scheduled when ImportImages is
    ''' already true at this point.
    ''' </summary>
    Private Sub RectronPricelistImportWS_AfterPipelineSetup(ddx As melredor.MelreDorContext) Handles Me.AfterPipelineSetup

        If ImportImages Then

            ImageChecker.TaskController = Me
            ImageChecker.Parent = Me
            ' Placed directly after the parse-file task, which is the one that feeds it items.
            addTaskAfter(Of PricelistImportWS_ParseFileTask)(ImageChecker)

        End If

    End Sub

    Private Sub RectronPricelistImportWS_ParseFile(fn As String) Handles Me.ParseFile

        Dim rxml As Xml.Linq.XElement
        Try
            rxml = Xml.Linq.XElement.Load(fn)
        Catch ex As Xml.XmlException
            Throw New melredor.InvalidBizException("Invalid XML Feed")
        End Try

        '<ProductDto>
        '  <Title>MICROSOFT RETAIL? UK MULTI BLACK BI NL KEYBOARD FOR BUSINESS V2</Title> 
        '  <VendorCode>HR6-S0005 B</VendorCode> 
        '  <ProductLine>HP</ProductLine> 
        '  <Code>HR6-S0005 B</Code> 
        '  <UpcBarcode>0090959441241</UpcBarcode> 
        '  <UnitType>Ea</UnitType> 
        '  <Status>Active</Status> 
        '  <Description>Japanese Keyboard w/Scorpius Software</Description> 
        '  <OnHand>382</OnHand> 
        '  <SellingPrice>7.200</SellingPrice> 
        '</ProductDto> 

        Dim prods = rxml.Descendants("ProductDto")
        For Each pxml In prods
            ' A missing Status element gives Nothing, which also differs from "Active", so such
            ' products are skipped too.
            If CStr(pxml.Element("Status")) <> "Active" Then Continue For

            Dim newitem As New PricelistItem
            newitem.ProductCode = CStr(pxml.Element("Code"))
            newitem.Barcode = CStr(pxml.Element("UpcBarcode"))
            If Not String.IsNullOrEmpty(CStr(pxml.Element("ProductLine"))) Then
                newitem.Category.Add(CStr(pxml.Element("ProductLine")))
            End If
            newitem.ProductName = CStr(pxml.Element("Title"))
            newitem.Description = CStr(pxml.Element("Description"))
            ' A missing or non-numeric OnHand fails the whole parse; e.g. 382 gives HasStock True,
            ' 0 gives False.
            newitem.StockQty = CInt(pxml.Element("OnHand"))
            newitem.HasStock = newitem.StockQty > 0
            ' The XElement conversion ignores the current culture, so "7.200" becomes 7.2 whatever
            ' the server locale.
            newitem.ListPrice = CDec(pxml.Element("SellingPrice"))
            newitem.Model = CStr(pxml.Element("VendorCode"))

            ItemsToImport.Enqueue(newitem)

            If ImportImages Then
                ImageChecker.Add(newitem)
            End If
        Next
        ' Set even when images are off, telling the checker no more items will arrive so its
        ' workers can finish once the queue drains.
        ImageChecker.ItemQueueFinishedAdding = True


    End Sub


End Class


Public Class RectronPricelistImageCheck
    Inherits melredor.MultiConsumerTask(Of PricelistItem)

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Image Check"
        End Get
    End Property

    Public Property Parent As RectronPricelistImportWS

    Public Sub New()
        ' Fixed at eight workers with automatic throughput tuning turned off.
        Me.AutoManageTPS = False
        Me.workercount = 8
    End Sub

    ''' <summary>
    ''' One client instance is shared by all eight workers.
    ''' </summary>
    Dim rclient As New siWebRestClient

    Public Overrides Sub ProcessItem(itg As PricelistItem)
        ' The product code is escaped because codes contain spaces, e.g. "HR6-S0005 B" becomes
        ' "HR6-S0005%20B".
        Dim url As String = String.Format("https://rctdatafeed.azurewebsites.net/xml/{0}/v1/Products/images/{1}", Parent.UserId, Uri.EscapeDataString(itg.ProductCode))
        Dim r As String
        Try
            ' A failed lookup leaves the item with no image URLs rather than stopping the task.
            r = rclient.WebGetCached(url)
        Catch ex As RestWebException
            Exit Sub
        End Try

        Dim rxml As Xml.Linq.XElement = Xml.Linq.XElement.Parse(r)
        '<ArrayOfProductImageDto>
        '   <ProductImageDto>
        '      <vendorCode>HR6-S0005 GY A</vendorCode>
        '      <imageUrl>http://images.example/RIMAGES/rtuk/HR6-S0005 GY A.jpg</imageUrl>
        '   </ProductImageDto>
        '</ArrayOfProductImageDto>
        Dim imgxml = rxml.Descendants("ProductImageDto")
        Dim imageurl As String


        ' Each ProductImageDto adds one URL, in feed order; an empty array adds none.
        For Each ixml In imgxml
            imageurl = ixml.Element("imageUrl").Value
            itg.imageURLs.Add(imageurl)
        Next

    End Sub

End Class
