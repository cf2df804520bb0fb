' Exports selected stock items to a Prestashop web store as products through its web service,
' keeping a link table from stock numbers to Prestashop product ids. Run first loads the lookup
' maps built by the other Prestashop exporters (categories, config, features, taxes,
' manufacturers, tags) into fields and refreshes the product and main stock-level mappings. It
' then calls AddUpdateProduct once per selected item inside that item's own save transaction.
' AddUpdateProduct derives the product fields, builds the product XML with its category, feature,
' accessory and tag associations, and sends it through AddUpdateXML. From the response it records
' the product's main stock_available id. AddUpdateProduct relies on the fields Run sets, so Run
' must come first; Cleanup passes the product mapping to DeleteNotExportedOnPrestashop.
Imports System.Linq
Imports System.Xml.Linq
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports melredor
Imports AppCore
Imports AppCore.Utils
Imports melredor.App
Imports melredor.Queries
Imports melredor.Stock
Imports melredor.Common
Imports System.Math

Namespace Prestashop

    Partial Class PrestashopProductExport : Inherits WSItemBase

        ''' <summary>
        ''' Stock group number to Prestashop category id; set in Run from the PrestashopStockGroup
        ''' exporter.
        ''' </summary>
        Private psmapStGroup As Core_Prestashop_LinkMapper(Of melredor.Stock.Stgroups)
        ''' <summary>
        ''' Prestashop configuration values by key name; PS_HOME_CATEGORY and PS_SHOP_DEFAULT are
        ''' read with the dictionary indexer, so a missing key raises KeyNotFoundException for the
        ''' item.
        ''' </summary>
        Private psConfig As Dictionary(Of String, String)
        Private psImagesMap As Core_Prestashop_LinkMapper(Of melredor.Stock.Stock_Image)
        ''' <summary>
        ''' Stock number to Prestashop product id for this site; created in the constructor so it
        ''' exists before Setup or Run fill it.
        ''' </summary>
        Public Mapping As Core_Prestashop_LinkMapper(Of Stock.Stmaster)
        ''' <summary>
        ''' Stock number to the stock_available id of the product's own row, the one whose
        ''' id_product_attribute is 0, written after each product is sent.
        ''' </summary>
        Private MappingStockLevelMain As Core_Prestashop_LinkMapper(Of Stock.Stmaster)

        ''' <summary>
        ''' Feature and feature value maps; a product feature is only sent when both its feature and
        ''' its value have an entry.
        ''' </summary>
        Private psMapFeature As Core_Prestashop_LinkMapper(Of melredor.Stock.Stock_Feature)
        Private psMapFeatureValue As Core_Prestashop_LinkMapper(Of melredor.Stock.Stock_Feature_Value)

        Private psmapAttribute As Core_Prestashop_LinkMapper(Of melredor.Stock.Stock_Attribute)
        Private psmapAttributeValue As Core_Prestashop_LinkMapper(Of melredor.Stock.Stock_Attribute_Value)

        ''' <summary>
        ''' Sales VAT number to tax rules group id; unlike the other maps it is indexed directly in
        ''' the XML with no ContainsKey check.
        ''' </summary>
        Private psmapTaxRuleGroup As Core_Prestashop_LinkMapper(Of melredor.Common.C_Vattable)

        ''' <summary>
        ''' Manufacturer map is keyed by the brand id from PrestashopManufacturer.GetBrandID, and
        ''' the tag map by tag text; psmapTag is only assigned when tags are enabled.
        ''' </summary>
        Private psmapManufacturer As Core_Prestashop_LinkMapper
        Private psmapTag As Core_Prestashop_LinkMapper

        Private _allstock As List(Of Stock.Stmaster)

        ''' <summary>
        ''' Nothing means the store's reference list has not been fetched yet; see
        ''' GetExistingProductRefrencesIfNeeded.
        ''' </summary>
        Private psWebExistingReferences As Dictionary(Of String, Integer) = Nothing

        Public Sub New(ByVal main As Prestashop)
            MyBase.New(main)
            Me.Title = "Product Export"
            Mapping = New Core_Prestashop_LinkMapper(Of Stock.Stmaster)("stock", "product", ImporterMain.siteno)
        End Sub

        Public Overrides Sub Setup(ddx As MelreDorContext)
            ' Loads the stored stock-to-product links from the database.
            Mapping.retrieve(ddx)
        End Sub

        ''' <summary>
        ''' Builds and sends one product; ddx must be inside the save transaction that Run opens,
        ''' because a link found by reference is written before the product is sent.
        ''' </summary>
        Private Sub AddUpdateProduct(ByVal ddx As MelreDorContext, ByVal stm As Stock.Stmaster)
            stm.loadMain_Unit(False, False)

            ' Both values are converted implicitly from the config string to Integer.
            Dim home_category As Integer = psConfig("PS_HOME_CATEGORY")
            Dim shop_default As Integer = psConfig("PS_SHOP_DEFAULT")

            Dim short_desc_limit As Integer = 120
            ' The short description defaults to 120 characters unless the shop config gives its
            ' own limit.
            If psConfig.ContainsKey("PS_PRODUCT_SHORT_DESC_LIMIT") Then
                short_desc_limit = Integer.Parse(psConfig("PS_PRODUCT_SHORT_DESC_LIMIT"))
            End If

            Dim stockgroupx As Integer
            ' Items whose stock group has no category mapping fall back to the shop's home
            ' category.
            If psmapStGroup.ContainsKey(stm.groupno) Then
                stockgroupx = psmapStGroup(stm.groupno)
            Else
                stockgroupx = home_category
            End If

            Dim existing_id As String = Nothing

            ' The product id is looked up first in the stored mapping and then by matching the
            ' stock code against Prestashop references; a reference match is saved so later runs
            ' find it directly.
            If Mapping.ContainsKey(stm.stockno) Then
                existing_id = Mapping(stm.stockno)
            End If

            'Check stockcode
            If existing_id Is Nothing Then
                GetExistingProductRefrencesIfNeeded()
                ' The lookup uses the raw stock code, with the dictionary's default ordinal,
                ' case-sensitive comparison.
                If psWebExistingReferences.ContainsKey(stm.stcode) Then
                    existing_id = psWebExistingReferences(stm.stcode)
                    Mapping.setMap(ddx, stm.stockno, existing_id, Nothing)
                End If
            End If

            ' Stays Nothing for non-featured items; Nothing entries are skipped when categories
            ' are written.
            Dim is_home_featured As Integer? = Nothing
            If stm.is_web_featured Then
                is_home_featured = home_category
            End If

            Dim brand As String = Nothing
            ' brand stays Nothing when the item has no brand id or the brand is not mapped, which
            ' leaves id_manufacturer empty.
            Dim bkey = PrestashopManufacturer.GetBrandID(stm.brand_name)
            If bkey IsNot Nothing AndAlso psmapManufacturer.ContainsKey(bkey) Then
                brand = psmapManufacturer(bkey)
            End If

            '//// supplier stock level
            Dim supplier_has_stock As Boolean = stm.supplier_has_stock
            ' Virtual items take supplier stock from their combination members: the item counts as
            ' in stock with the supplier when the highest HAS_STOCK among the linked items is 1.
            If stm.webshop_virtualitem Then

                supplier_has_stock = ddx.getSQLvalueInt(<sql>select max(STOCK_SUPPLIER.HAS_STOCK) from STOCK_COMBINATION
left join STOCK_SUPPLIER on STOCK_SUPPLIER.STOCKNO=STOCK_COMBINATION.LINKEDSTOCKNO 
where masterstockno=@stockno</sql>.Value, New With {.stockno = stm.stockno}) = 1
            End If

            '//// Default stock status
            Dim available_now As String = Nothing 'In stock with us
            Dim available_later As String = Nothing 'Supplier has stock
            ' Default availability texts apply when the item has no stock status.
            available_now = "In stock with us"
            If supplier_has_stock Then
                available_later = "Supplier has stock"
            Else
                available_later = "Supplier Stock Level Unknown"
            End If

            '//// Custom stock status if assigned
            If stm.statusno IsNot Nothing Then
                ' An assigned status replaces both texts, cut to 127 characters; its
                ' supplier-has-stock text replaces the backorder text only when the supplier has
                ' stock and that text is non-empty.
                stm.loadStatus(False, False)
                available_now = string2name(stm.Status.webshop_instock_description, 127)
                available_later = string2name(stm.Status.webshop_backorder_description, 127)
                If supplier_has_stock AndAlso Not String.IsNullOrEmpty(stm.Status.webshop_supplierhasstock_descr) Then
                    available_later = string2name(stm.Status.webshop_supplierhasstock_descr, 127)
                End If
            End If

            Dim title As String
            ' The webshop item name takes priority over description1 as the product name, limited
            ' to 127 characters.
            If String.IsNullOrEmpty(stm.webshop_itemname) Then
                title = string2CatalogName(stm.description1, 127)
            Else
                title = string2CatalogName(stm.webshop_itemname, 127)
            End If

            Dim description As String
            ' A memo with no visible text once HTML is stripped (only tags or whitespace, say) is
            ' sent as an empty description; otherwise the memo HTML is sent, cleaned unless the
            ' fixup config flag is turned off.
            If String.IsNullOrEmpty(csharpworkarounds.csUtil.TextFromHTML(stm.memo)) Then
                description = ""
            Else
                description = coalesce(stm.memo, "")
                If ddx.Config.getConfigBool("integrate.prestashop.product.fixup_html_description", True) Then
                    description = csharpworkarounds.csUtil.CleanHtml(description)
                End If
            End If

            ' When the shop forbids iframes, any memo containing "iframe" in any letter case skips
            ' the item with a notice; nothing is sent, but Run still commits the transaction,
            ' including a link saved from a reference match.
            If psConfig.ContainsKey("PS_ALLOW_HTML_IFRAME") AndAlso psConfig("PS_ALLOW_HTML_IFRAME") = "0" AndAlso description.ToLowerInvariant.Contains("iframe") Then
                ImporterMain.Notices.Enqueue($"Item ({stm.stcode}) - Memo contains IFRAME not allowed by Prestashop config")
                Exit Sub
            End If

            Dim short_desc As String = stringlimit(stm.description2, short_desc_limit)
            Dim create_date As Date
            If stm.date_added.HasValue Then
                create_date = stm.date_added.Value
            Else
                ' Items without an added date are dated 1 January of the previous year.
                create_date = DateSerial(Date.Today.Year - 1, 1, 1)
            End If

            ' This DateSerial value marks "no available date" and is compared by equality below.
            Dim update_date As Date = DateSerial(0, 0, 0)

            ' Earliest expected arrival across purchase orders that are ordered, not cancelled,
            ' not arrived, and still have outstanding quantity for this item.
            Dim availdate As Date? = ddx.getSQLvalueDate(<sql><![CDATA[SELECT
      Min(ST_ORDER.ESTIMATED_TIME_ARRIVAL) AS min_eta
    FROM
      ST_ORDER
      INNER JOIN ST_ORDER_DETAIL ON ST_ORDER_DETAIL.ORDERNO = ST_ORDER.ORDERNO
    WHERE
      ST_ORDER.IS_ORDERED = 1 AND
      ST_ORDER.IS_CANCELLED = 0 AND
      ST_ORDER.IS_ARRIVED = 0 AND
      ST_ORDER_DETAIL.STOCKNO = @STOCKNO AND
      ST_ORDER_DETAIL.QUANTITY <> ST_ORDER_DETAIL.QUANTITY_ARRIVED]]></sql>.Value, New With {.stockno = stm.stockno})

            If availdate.HasValue Then
                ' Net quantity, e.g. instock 0 + onorder 5 - stock_reserved 0 - onorder_reserved 2
                ' = 3; the ETA becomes the available date only when that is positive and the ETA
                ' is after today.
                Dim itemqty As Decimal = stm.instock + stm.onorder - stm.stock_reserved - stm.onorder_reserved
                If availdate.Value > Date.Today And itemqty > Decimal.Zero Then
                    update_date = availdate.Value
                End If
            End If

            Dim available_date As String
            ' With no qualifying ETA, available_date is Nothing and the element is sent empty.
            If update_date = DateSerial(0, 0, 0) Then
                available_date = Nothing
            Else
                available_date = date2string(update_date)
            End If

            Dim ref As String = string2name(stm.stcode, 127)

            Dim condition As String
            condition = "new"
            ' Only the condition codes "used" and "refurbished" pass through; any other code, or
            ' no condition, is sent as "new".
            If stm.conditionno IsNot Nothing Then
                stm.loadCondition(False, False)
                Dim cond_code = stm.Condition.code
                If cond_code = "used" Then
                    condition = "used"
                ElseIf cond_code = "refurbished" Then
                    condition = "refurbished"
                Else
                    condition = "new"
                End If
            End If

            Dim meta_description As String
            ' The meta description falls back from the web meta description to description2 to
            ' description1, then is reduced to plain text of at most 255 characters.
            meta_description = coalesce(stm.web_meta_description, stm.description2, stm.description1, "")
            meta_description = textonly(meta_description, 255)

            Dim meta_title As String = coalesce(stm.web_meta_title, "")
            meta_title = textonly(meta_title, 128)

            Dim price As Decimal
            Dim pricestm As Stock.Stock_Unit_Price = stm.Main_Unit
            ' Virtual items are priced from the main unit of their default combination's linked
            ' item; if there is no default combination, the item's own main unit is used.
            If stm.webshop_virtualitem Then
                Dim combo = Stock_Combination.GetDefaultCombo(ddx, stm.stockno)
                If combo IsNot Nothing Then
                    pricestm = combo.Linkedstock.Main_Unit
                End If
            End If
            ' The inclusive price at the site's price level is converted to ex-VAT and clamped at
            ' zero, so a negative price is never sent.
            price = Max(pricestm.ExFromInc(pricestm.GetPriceInclByLevel(ImporterMain.PriceLevel), 6), 0)

            Dim upc As String = ""
            ' The barcode goes to upc or ean13 depending on which format check it passes;
            ' otherwise both stay empty.
            If BarcodeIsUpc(stm.barcode) Then upc = stm.barcode

            Dim ean13 As String = ""
            If BarcodeIsEan13(stm.barcode) Then ean13 = stm.barcode

            ' Text fields use language id 1 only; the association containers start empty and are
            ' filled below, and stock_availables is left empty for the store to fill in its
            ' response.
            Dim nsshop = <?xml version="1.0" encoding="UTF-8"?>
                         <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                             <product>
                                 <id_category_default><%= stockgroupx %></id_category_default>
                                 <id_shop_default><%= shop_default %></id_shop_default>
                                 <id_manufacturer><%= brand %></id_manufacturer>
                                 <reference><%= ref %></reference>
                                 <upc><%= upc %></upc>
                                 <ean13><%= ean13 %></ean13>
                                 <width><%= stm.width_ %></width>
                                 <height><%= stm.height_ %></height>
                                 <depth><%= stm.length_ %></depth>
                                 <weight><%= stm.mass_kg %></weight>
                                 <on_sale><%= Bool2Int(stm.is_on_sale) %></on_sale>
                                 <price><%= price %></price>
                                 <id_tax_rules_group><%= psmapTaxRuleGroup(stm.vatnosales) %></id_tax_rules_group>
                                 <active>1</active>
                                 <state>1</state>
                                 <minimal_quantity>1</minimal_quantity>
                                 <low_stock_alert>0</low_stock_alert>
                                 <is_virtual><%= Bool2Int(stm.serviceitem) %></is_virtual>
                                 <show_price><%= Bool2Int(stm.web_showprice) %></show_price>
                                 <available_for_order><%= Bool2Int(stm.available_for_order) %></available_for_order>
                                 <link_rewrite>
                                     <language id="1"><%= string2url(title) %></language>
                                 </link_rewrite>
                                 <name>
                                     <language id="1"><%= title %></language>
                                 </name>
                                 <description>
                                     <language id="1"><%= New XCData(sanitize(description)) %></language>
                                 </description>
                                 <description_short>
                                     <language id="1"><%= sanitize(short_desc) %></language>
                                 </description_short>
                                 <available_now>
                                     <language id="1"><%= available_now %></language>
                                 </available_now>
                                 <available_later>
                                     <language id="1"><%= available_later %></language>
                                 </available_later>
                                 <date_add><%= date2string(create_date) %></date_add>
                                 <available_date><%= available_date %></available_date>
                                 <condition><%= condition %></condition>
                                 <meta_title>
                                     <language id="1"><%= meta_title %></language>
                                 </meta_title>
                                 <meta_description>
                                     <language id="1"><%= meta_description %></language>
                                 </meta_description>
                                 <associations>
                                     <categories></categories>
                                     <stock_availables></stock_availables>
                                     <product_features node_type="product_feature"></product_features>
                                     <accessories nodeType="product" api="products"></accessories>
                                 </associations>
                             </product>
                         </prestashop>

            ' nsprodx refers to the same XDocument as nsshop, so the additions below change the
            ' document that is sent.
            Dim nsprodx = nsshop

            ' Order is default category, then home category for featured items, then additional
            ' categories; e.g. default 5, featured home 2 and extra categories 5 and 7 give 5, 2,
            ' 7.
            Dim catz As New List(Of Integer?)
            catz.Add(stockgroupx)
            catz.Add(is_home_featured)

            '//// category
            stm.AdditionalCategories.Load(ddx, False)
            ' Additional categories without a Prestashop mapping are left out.
            For Each stgroupx In stm.AdditionalCategories
                If Not psmapStGroup.ContainsKey(stgroupx.groupno) Then Continue For
                Dim xcatid = psmapStGroup(stgroupx.groupno)
                If Not catz.Contains(CInt(xcatid)) Then
                    catz.Add(CInt(xcatid))
                End If
            Next

            For Each catid In catz
                If catid Is Nothing Then Continue For
                Dim nsrow = <category>
                                <id><%= catid %></id>
                            </category>
                nsprodx.Root.Element("product").Element("associations").Element("categories").Add(nsrow)
            Next

            '//// Feature Value
            stm.Features.Load(Nothing, False)
            ' Duplicate features are removed before emitting so each feature is sent once per
            ' product.
            stm.Features.RemoveDuplicated(ddx)

            For Each stockfeaturex In stm.Features
                ' A feature is only linked when both the feature and its chosen value are already
                ' mapped on the web.
                If psMapFeature.ContainsKey(stockfeaturex.stockfeatureno) AndAlso psMapFeatureValue.ContainsKey(stockfeaturex.valueno) Then
                    Dim nsrow = <product_feature>
                                    <id><%= psMapFeature(stockfeaturex.stockfeatureno) %></id>
                                    <custom><![CDATA[0]]></custom>
                                    <id_feature_value><%= psMapFeatureValue(stockfeaturex.valueno) %></id_feature_value>
                                </product_feature>

                    nsprodx.Root.Element("product").Element("associations").Element("product_features").Add(nsrow)
                End If
            Next

            '//// Accessories
            Dim similar = Stmaster_Similar.SimilarTo(ddx, stm.stockno)
            ' Similar items are linked as accessories only when they have a stock number and
            ' already have a product mapping.
            For Each similarx In similar
                If Not similarx.stockno.HasValue Then Continue For
                If Mapping.ContainsKey(similarx.stockno) Then
                    Dim nsrow = <product>
                                    <id><%= Mapping(similarx.stockno) %></id>
                                </product>
                    nsprodx.Root.Element("product").Element("associations").Element("accessories").Add(nsrow)
                End If
            Next

            '//// Tags
            If ddx.Config.getConfigBool("integrate.prestashop.product.tags.enable", True) Then
                ' Tags come from the item's web tags plus, optionally, the configured labels of
                ' its set custom flags, trimmed and lower-cased; the HashSet collapses duplicates
                ' and unmapped tags are skipped.
                Dim tagz As HashSet(Of String) = PrestashopProductTag.TagSplitter(stm.web_tags)
                'Adding the custom bool as tag
                If ddx.Config.getConfigBool("integrate.prestashop.product.custom_bool_123_as_tags", True) Then
                    If stm.custom_bool_1 Then tagz.Add(ddx.Config.getConfigStr("stock.label.custom_bool_1", True).Trim.ToLowerInvariant())
                    If stm.custom_bool_2 Then tagz.Add(ddx.Config.getConfigStr("stock.label.custom_bool_2", True).Trim.ToLowerInvariant())
                    If stm.custom_bool_3 Then tagz.Add(ddx.Config.getConfigStr("stock.label.custom_bool_3", True).Trim.ToLowerInvariant())
                End If

                ' The tags element is added only under the same config flag that makes Run load
                ' psmapTag, so psmapTag is set whenever it is read here.
                Dim nstagx = <tags></tags>
                For Each Tag In tagz
                    If Not psmapTag.ContainsKey(Tag) Then Continue For
                    Dim nsrow = <tag>
                                    <id><%= psmapTag(Tag) %></id>
                                </tag>
                    nstagx.Add(nsrow)
                Next

                nsprodx.Root.Element("product").Element("associations").Add(nstagx)
            End If

            Dim resObj As XElement = Nothing
            ' existing_id is Nothing when no link was found; the stock number is passed so
            ' AddUpdateXML can keep the Mapping entry for this item.
            resObj = AddUpdateXML(Mapping, ddx, existing_id, stm.stockno, nsprodx, "product", "products", False)
            If resObj IsNot Nothing Then
                ' The response's stock entries are read as stock_available descendants, falling
                ' back to stock_availables; with none, the main stock-level link is deleted.
                Dim stock_avail_node = resObj.Element("product").Element("associations").Element("stock_availables")
                Dim stock_avail_enum As IEnumerable(Of XElement) = stock_avail_node.Descendants("stock_available")
                If stock_avail_enum.Count = 0 Then stock_avail_enum = stock_avail_node.Descendants("stock_availables")
                If stock_avail_enum.Count = 0 Then MappingStockLevelMain.Delete(ddx, stm.stockno)
                For Each stock_avail In stock_avail_enum
                    Dim stock_available_id As Integer = stock_avail.Element("id")
                    Dim stock_product_attribute_id As Integer = stock_avail.Element("id_product_attribute")
                    ' A zero id_product_attribute marks the product's own stock row rather than a
                    ' combination's, and only that row is mapped.
                    If stock_product_attribute_id = 0 Then
                        MappingStockLevelMain.setMap(ddx, stm.stockno, stock_available_id, Nothing)
                    End If
                Next
            End If
        End Sub

        Private Sub GetExistingProductRefrencesIfNeeded()
            ' The reference list is fetched once per instance. The dictionary is created before
            ' the request; a failed request clears it again and raises, so a later item retries.
            If psWebExistingReferences IsNot Nothing Then Exit Sub
            psWebExistingReferences = New Dictionary(Of String, Integer)

            RaiseItemProgress(Nothing, Nothing, "Getting existing product references")
            Try
                Dim req As String = ImporterMain.buildAPIUrl($"/products?display=[id,reference]")
                Dim resx = ImporterMain.WebGet(req, 0, 5)
                ' Only non-blank references are kept; if two products share a reference, the later
                ' one in the response overwrites the earlier.
                For Each nodex In resx.Element("products").Descendants("product")
                    Dim cid As Integer = CInt(nodex.Element("id").Value)
                    Dim xref As String = nodex.Element("reference").Value
                    If Not String.IsNullOrWhiteSpace(xref) Then
                        psWebExistingReferences(xref) = cid
                    End If
                Next
            Catch ex As RestWebException
                psWebExistingReferences = Nothing
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Order matters: the lookup maps are loaded before any item is processed, and
        ''' MappingStockLevelMain is loaded before the loop because AddUpdateProduct writes to it.
        ''' </summary>
        Public Overrides Sub Run(ByVal ddx As MelreDorContext)
            psmapStGroup = ImporterMain.Resolve(Of PrestashopStockGroup).Mapping
            psConfig = ImporterMain.Resolve(Of PrestashopConfig).Mapping
            psmapAttribute = ImporterMain.Resolve(Of PrestashopAttribute).Mapping
            psmapAttributeValue = ImporterMain.Resolve(Of PrestashopAttributeValue).Mapping
            psMapFeature = ImporterMain.Resolve(Of PrestashopProductFeature).MappingFeature
            psMapFeatureValue = ImporterMain.Resolve(Of PrestashopProductFeature).MappingFeatureValue
            psmapTaxRuleGroup = ImporterMain.Resolve(Of PrestashopTaxes).MappingTaxRuleGroup
            psmapManufacturer = ImporterMain.Resolve(Of PrestashopManufacturer).Mapping

            If ddx.Config.getConfigBool("integrate.prestashop.product.tags.enable", True) Then
                psmapTag = ImporterMain.Resolve(Of PrestashopProductTag).MappingTag
            End If

            ' The product mapping is reloaded here as well as in Setup, then checked against the
            ' store's products resource.
            Mapping.retrieve(ddx)

            RemoveNotExistOnWeb(Mapping, ddx, "product", "products")

            MappingStockLevelMain = ImporterMain.Resolve(Of PrestashopStockLevel).MappingStockLevelMain
            MappingStockLevelMain.retrieve(ddx)

            RaiseItemProgress(Nothing, Nothing, "Data")

            Dim dg As New MelreDorQuery(Of Stock.Stmaster)(ddx)
            ' Items are limited by the site's own SQL filter.
            dg.AddCustomWhere(ImporterMain.SQLItemsWhere)
            dg.Run()
            For Each stm As Stock.Stmaster In dg.List
                ' Each item has its own transaction; any exception rolls back that item's database
                ' changes, is queued as a notice, and the loop moves on to the next item.
                Try
                    ddx.BeginSave(False, False, Nothing, Nothing)
                    RaiseItemProgress(dg.List.Count, dg.List.IndexOf(stm), $"Item:{stm.stcode}")
                    AddUpdateProduct(ddx, stm)
                    ddx.EndSave(False)
                Catch ex As Exception
                    ddx.RollbackTransaction()
                    ' The type check is exact, so only a RestWebException itself adds FullMessage;
                    ' subclasses get the plain message.
                    If ex.GetType Is GetType(RestWebException) Then
                        Dim ex2 = DirectCast(ex, RestWebException)
                        ImporterMain.Notices.Enqueue($"Could not sync item {stm.stcode} - {ex.Message}{vbNewLine}{ex2.FullMessage}{vbNewLine}{ex.ToString()}")
                    Else
                        ImporterMain.Notices.Enqueue($"Could not sync item {stm.stcode} - {ex.Message}{vbNewLine}{ex.ToString()}")
                    End If
                End Try
                ' Cancellation is checked after each item and returns before the mapping cleanup.
                If ImporterMain.cts.IsCancellationRequested Then Exit Sub
            Next

            RaiseItemProgress(100, 99, "Detect Unused")
            ' Stock numbers of every selected item are kept, including items that failed or were
            ' skipped, so their links survive Mapping.Cleanup.
            Dim keepref As List(Of Integer) = (From i As Stock.Stmaster In dg.List Select i.stockno).ToList()
            Mapping.Cleanup(ddx, keepref)
        End Sub

        Public Overrides Sub Cleanup(ByVal ddx As MelreDorContext)
            ' Passes the product mapping and the products resource to
            ' DeleteNotExportedOnPrestashop.
            DeleteNotExportedOnPrestashop(Mapping, ddx, "product", "products")
        End Sub

    End Class

End Namespace
