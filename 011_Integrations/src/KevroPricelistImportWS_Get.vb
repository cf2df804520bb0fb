' Fetches the supplier's stock feed over SOAP and turns it into pricelist items. Run opens a
' client with basic-auth transport security, logs in with the credentials held on SharedData,
' checks the session, downloads the feed as XML, saves it as stock.xml in the temp directory, and
' parses each Item element. Each variant is queued under a code built from its stock code and
' stock ID. The first variant seen for each stock code is preceded by a combo master item. A
' Finally block closes the client and falls back to Abort if Close throws.
Imports melredor
Imports System.ServiceModel

Public Class KevroPricelistImportWS_Get
    Inherits MaintenanceBase

    ''' <summary>
    ''' The owning import object, which supplies the credentials, tmpdir and the ItemsToImport
    ''' queue.
    ''' </summary>
    Public Property SharedData As KevroPricelistImportWS

    ''' <summary>
    ''' Address of the StockFeed SOAP service.
    ''' </summary>
    Public Shared Property ServiceURL As String = "https://wslive.kevro.co.za/StockFeed.asmx"

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Get Pricelist"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)

        ' Transport mode needs an https address. In buffered mode WCF requires MaxBufferSize to
        ' equal MaxReceivedMessageSize, so both are set to Int32.MaxValue and a large feed is not
        ' rejected for size.
        Dim binding As New BasicHttpBinding
        binding.Security.Mode = BasicHttpSecurityMode.Transport
        binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic
        binding.AllowCookies = True
        binding.MaxBufferPoolSize = 524288
        binding.MaxBufferSize = Integer.MaxValue
        binding.MaxReceivedMessageSize = 2147483647

        Dim address As New EndpointAddress(ServiceURL)
        Dim client As New KevroSoapWS.StockFeedSoapClient(binding, address)
        client.ClientCredentials.UserName.UserName = "YOUR_SERVICE_USERNAME"
        client.ClientCredentials.UserName.Password = "YOUR_SERVICE_PASSWORD"
        client.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation
        Try
        client.Open()

        Dim token As String = SharedData.Token
        Dim user_name As String = SharedData.Username
        Dim pass_word As String = SharedData.Password
        Dim entity_name As String = SharedData.EntityName
        Dim entity_id As Integer = SharedData.EntityID
        Dim format As String = "XML"

        ' Each call reports failure through Callresult rather than by throwing, so login, session
        ' and feed are checked in that order. Any false result throws InvalidBizException, and the
        ' Finally block still closes the client. A failed login gives a fixed message, while the
        ' other two pass on ErrorMsg.
        Dim loginResult As KevroSoapWS.Response = client.login(token, user_name, pass_word, entity_name, entity_id)
        If Not loginResult.Callresult Then
            Throw New InvalidBizException("Login Failed")
        End If

        Dim sessionResult As KevroSoapWS.Response = client.CheckIfSessionIsActive()
        If Not sessionResult.Callresult Then
            Throw New InvalidBizException(sessionResult.ErrorMsg)
        End If

        ReportProgress(50, "Download")
        Dim feed As KevroSoapWS.Response = client.GetFeedByEntityID(entity_id, user_name, pass_word, format)
        If Not feed.Callresult Then
            Throw New InvalidBizException(feed.ErrorMsg)
        End If

        Dim xroot As XElement
        Dim xmlfn As String = IO.Path.Combine(SharedData.tmpdir, "stock.xml")
        ' File.WriteAllText writes UTF-8 by default, which matches the UTF-8 reader used below.
        IO.File.WriteAllText(xmlfn, feed.ResponseData)
        ReportProgress(75, "Parsing")
        Using rd As New IO.StreamReader(xmlfn, System.Text.Encoding.UTF8)
            xroot = XElement.Load(rd)
        End Using

        Dim masters As New HashSet(Of String)
        ' Descendants finds Item elements at any depth, not only direct children of the root.
        Dim items As IEnumerable(Of XElement) = From itm In xroot.Descendants("Item") Select itm

        For Each itm As XElement In items
            ' A missing string element converts to Nothing. CInt and CDec throw on a missing or
            ' non-numeric StockHeaderID, StockID, BasePrice, DiscountBasePrice or RoyaltyFactor,
            ' and that ends the run.
            Dim stock_code As String = CStr(itm.Element("StockCode"))
            Dim stock_header_id As Integer = CInt(itm.Element("StockHeaderID"))
            Dim stock_id As Integer = CInt(itm.Element("StockID"))
            Dim description As String = CStr(itm.Element("Description"))
            Dim colour As String = CStr(itm.Element("Colour"))
            Dim size As String = CStr(itm.Element("Size"))
            Dim color_status As String = CStr(itm.Element("ColorStatus"))
            Dim base_price As Decimal = CDec(itm.Element("BasePrice"))
            Dim discount_base_price As Decimal = CDec(itm.Element("DiscountBasePrice"))
            Dim royalty_factor As Decimal = CDec(itm.Element("RoyaltyFactor"))
            Dim category As String = CStr(itm.Element("Category"))
            Dim item_type As String = CStr(itm.Element("Type"))
            Dim brand As String = CStr(itm.Element("Brand"))
            Dim image As String = CStr(itm.Element("Image"))

            Dim pricelst_item As New PricelistItem
            ' For example, stock code "AB1" with StockID 42 gives product code "AB1-42", so
            ' variants that share a stock code stay distinct.
            pricelst_item.ProductCode = String.Format("{0}-{1}", stock_code, stock_id)
            pricelst_item.ProductName = description
            pricelst_item.ListPrice = base_price
            pricelst_item.Category.Add(category)
            pricelst_item.Category.Add(item_type)
            pricelst_item.BrandName = brand
            If Not String.IsNullOrEmpty(image) Then
                pricelst_item.imageURLs.Add(image)
            End If
            ' Size is appended before colour, so description "Tee" with size "L" and colour "Red"
            ' gives the name "Tee L Red". That name also becomes Description and the Memo text.
            If Not String.IsNullOrEmpty(size) Then
                pricelst_item.Attributes("Size") = size
                pricelst_item.ProductName &= " " & size
            End If
            If Not String.IsNullOrEmpty(colour) Then
                pricelst_item.Attributes("Colour") = colour
                pricelst_item.ProductName &= " " & colour
            End If
            pricelst_item.Description = pricelst_item.ProductName
            pricelst_item.Memo = AppCore.Utils.nl2br(pricelst_item.ProductName)
            pricelst_item.ComboMasterCode = stock_code

            ' The masters set allows one master per stock code in this run. The master is queued
            ' ahead of the first variant and takes that variant's price and Category.
            If Not masters.Contains(stock_code) Then
                Dim master_item As New PricelistItem
                master_item.IsComboMaster = True
                master_item.ProductCode = stock_code
                master_item.ProductName = description
                master_item.Description = description
                master_item.Memo = description
                master_item.ListPrice = pricelst_item.ListPrice
                master_item.Category = pricelst_item.Category
                SharedData.ItemsToImport.Enqueue(master_item)
                masters.Add(stock_code)
            End If

            SharedData.ItemsToImport.Enqueue(pricelst_item)
        Next
        Finally
            Try
                client.Close()
            Catch
                client.Abort()
            End Try
        End Try

    End Sub

End Class
