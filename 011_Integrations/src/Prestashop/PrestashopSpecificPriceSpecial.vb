' Exports stock unit prices that have an active special as PrestaShop specific_price records, one
' per plain item and one per item combination. Setup must run before Run: it loads this exporter's
' own price-to-remote-id mapping and takes the product and combination mappings from their
' exporters, which the update methods use to find remote ids. Run first reconciles the mapping
' against the shop. It then collects specials from two queries and sends each through UpdateMain
' or UpdateCombo. Finally it hands the list of handled price numbers to Mapping.Cleanup.
Imports melredor
Imports melredor.App
Imports melredor.MelreDor
Imports melredor.BizClass
Imports melredor.Common
Imports melredor.Stock
Imports melredor.Sales

Namespace Prestashop
    Public Class PrestashopSpecificPriceSpecial
        Inherits WSItemBase

        ''' <summary>
        ''' Keys are price numbers. The same mapping holds records for plain items and for
        ''' combinations, because UpdateCombo also keys by the unit price number.
        ''' </summary>
        Public Mapping As New Core_Prestashop_LinkMapper(Of Stock_Unit_Price)("Stock_Unit_Price_Special", "specific_prices", ImporterMain.siteno)
        Private psmapProduct As Core_Prestashop_LinkMapper(Of Stmaster)
        Private psmapCombo As Core_Prestashop_LinkMapper(Of Stock_Combination)

        Public Sub New(ByVal main As Prestashop)
            MyBase.New(main)
            Title = "Specials"
        End Sub

        Public Overrides Sub Setup(ByVal ddx As MelreDorContext)
            Mapping.retrieve(ddx)
            psmapProduct = ImporterMain.Resolve(Of PrestashopProductExport).Mapping
            psmapCombo = ImporterMain.Resolve(Of PrestashopAttributeCombination).Mapping
        End Sub

        ''' <summary>
        ''' Builds and sends one specific_price for an item's price row. Items the product exporter
        ''' has not mapped are skipped, since there is no remote product to attach the price to.
        ''' </summary>
        Private Sub UpdateMain(ByVal ddx As MelreDorContext, ByVal special As Stock_Unit_Price)
            special.loadStock(False, False)
            If Not psmapProduct.ContainsKey(special.stockno) Then Return

            Dim productid = psmapProduct(special.stockno)

            Dim spi = Math.Max(special.GetPriceInclByLevel(ImporterMain.PriceLevel), 0)
            Dim speciala = UtilPricing.GetSpecial(ddx, special, Nothing)

            ' The reduction is the gap between the normal tax-inclusive price at the configured
            ' level and the tax-inclusive special, and negative prices are raised to 0 first. For
            ' example, 100 with a special of 80 gives a reduction of 20, while a special of 120
            ' gives -20, which is clamped to 0, so the record never raises the price.
            Dim spidif = spi - speciala.special_inc
            If spidif < 0 Then spidif = 0

            ' A price of -1 keeps the product's own price, so only the fixed amount reduction
            ' applies, tax included, from quantity 1. The zero ids leave the rule open to all
            ' shops, currencies, countries, groups and customers, and the validity window comes
            ' from the special's begin and end dates.
            Dim xdoc = <?xml version="1.0" encoding="UTF-8"?>
                       <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                           <specific_price>
                               <id_product><%= productid %></id_product>
                               <id_shop>0</id_shop>
                               <id_cart>0</id_cart>
                               <id_currency>0</id_currency>
                               <id_country>0</id_country>
                               <id_group>0</id_group>
                               <id_customer>0</id_customer>
                               <id_specific_price_rule>0</id_specific_price_rule>
                               <price><![CDATA[-1.000000]]></price>
                               <from_quantity><![CDATA[1]]></from_quantity>
                               <reduction><%= spidif %></reduction>
                               <reduction_tax>1</reduction_tax>
                               <reduction_type><![CDATA[amount]]></reduction_type>
                               <from><%= date2stringDateTimeStart(speciala.special_begin) %></from>
                               <to><%= date2stringDateTimeEnd(speciala.special_end) %></to>
                           </specific_price>
                       </prestashop>

            ' Nothing is passed when no remote record is known yet for this price number;
            ' otherwise the mapped id is passed so the existing record is targeted.
            Dim pmapid As String = Nothing
            If Mapping.ContainsKey(special.priceno) Then pmapid = Mapping(special.priceno)

            AddUpdateXML(Mapping, ddx, pmapid, special.priceno, xdoc, "specific_price", "specific_prices", False)
        End Sub

        ''' <summary>
        ''' Works like UpdateMain but for a combination. The price row belongs to the combination's
        ''' linked item, the product id comes from the master item, and id_product_attribute comes
        ''' from the combination mapping. If either mapping is missing, the row is skipped.
        ''' </summary>
        Private Sub UpdateCombo(ByVal ddx As MelreDorContext, ByVal combono As Integer, ByVal unitno As Integer, ByVal masterstockno As Integer)
            Dim unit = ddx.Load(Of Stock_Unit_Price)(unitno)
            unit.loadStock(False, False)
            If Not psmapProduct.ContainsKey(masterstockno) Then Return
            Dim productid = psmapProduct(masterstockno)

            If Not psmapCombo.ContainsKey(combono) Then Return
            Dim comboid = psmapCombo(combono)

            Dim spi = Math.Max(unit.GetPriceInclByLevel(ImporterMain.PriceLevel), 0)
            Dim speciala = UtilPricing.GetSpecial(ddx, unit, Nothing)

            Dim spidif = spi - speciala.special_inc
            If spidif < 0 Then spidif = 0

            Dim xdoc = <?xml version="1.0" encoding="UTF-8"?>
                       <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                           <specific_price>
                               <id_product><%= productid %></id_product>
                               <id_product_attribute><%= comboid %></id_product_attribute>
                               <id_shop>0</id_shop>
                               <id_cart>0</id_cart>
                               <id_currency>0</id_currency>
                               <id_country>0</id_country>
                               <id_group>0</id_group>
                               <id_customer>0</id_customer>
                               <id_specific_price_rule>0</id_specific_price_rule>
                               <price><![CDATA[-1.000000]]></price>
                               <from_quantity><![CDATA[1]]></from_quantity>
                               <reduction><%= spidif %></reduction>
                               <reduction_tax>1</reduction_tax>
                               <reduction_type><![CDATA[amount]]></reduction_type>
                               <from><%= date2stringDateTimeStart(speciala.special_begin) %></from>
                               <to><%= date2stringDateTimeEnd(speciala.special_end) %></to>
                           </specific_price>
                       </prestashop>

            Dim pmapid As String = Nothing
            If Mapping.ContainsKey(unitno) Then pmapid = Mapping(unitno)

            AddUpdateXML(Mapping, ddx, pmapid, unitno, xdoc, "specific_price", "specific_prices", False)
        End Sub

        Public Overrides Sub Run(ByVal ddx As MelreDorContext)
            RaiseItemProgress(0, 0, "Checking for remote deleted")
            RemoveNotExistOnWeb(Mapping, ddx, "specific_price", "specific_prices")
            RaiseItemProgress(0, 0, "Getting Items With Special Prices")
            Dim DDQ = New MelreDorQuery(Of Stock_Unit_Price)(ddx)
            ' An item row counts as active when today falls inside either of its two special
            ' windows.
            DDQ.AddCustomWhere("(CURRENT_DATE >= SPECIAL_begin AND CURRENT_DATE <= SPECIAL_END) OR (CURRENT_DATE >= SPECIAL_l2_begin AND CURRENT_DATE <= SPECIAL_l2_END)")
            DDQ.Run()

            RaiseItemProgress(0, 0, "Getting Combinations With Special Prices")
            ' Pairs each combination with the price rows of its linked stock item and returns the
            ' combination number, price number and master item number that UpdateCombo needs; only
            ' the first special window is checked here.
            Dim qstr As String =
                <sql>
                    <![CDATA[SELECT
  STOCK_COMBINATION.STOCKCOMBINATIONNO,
  STOCK_UNIT_PRICE.PRICENO,
  STOCK_COMBINATION.MASTERSTOCKNO
FROM
  STOCK_COMBINATION
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STOCK_COMBINATION.LINKEDSTOCKNO
WHERE CURRENT_DATE >= SPECIAL_begin AND CURRENT_DATE <= SPECIAL_END]]>
                </sql>.Value

            Dim dictc = ddx.getSQLvalues(qstr)

            Dim done = 0
            ' The progress total covers both lists, so one bar runs across item and combination
            ' specials.
            Dim total = DDQ.List.Count + dictc.Count

            ' Collects every price number sent in this run, from both loops, for Mapping.Cleanup
            ' at the end.
            Dim remid As New List(Of Integer)

            For Each special In DDQ.List
                done += 1
                RaiseItemProgress(total, done, "")
                UpdateMain(ddx, special)
                remid.Add(special.priceno)
            Next

            For Each drow In dictc
                done += 1
                RaiseItemProgress(total, done, "")
                UpdateCombo(ddx, drow("stockcombinationno"), drow("priceno"), drow("masterstockno"))
                remid.Add(drow("priceno"))
            Next

            Mapping.Cleanup(ddx, remid)
        End Sub

        Public Overrides Sub Cleanup(ByVal ddx As MelreDorContext)
            DeleteNotExportedOnPrestashop(Mapping, ddx, "specific_price", "specific_prices")
        End Sub

    End Class
End Namespace
