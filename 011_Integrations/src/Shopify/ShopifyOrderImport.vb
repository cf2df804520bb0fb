Imports Integrations.Shopify.Rest
Imports AppCore
Imports melredor.Quote
Imports melredor.Stock
Imports melredor.Supplier
Imports melredor.Customer
Imports melredor.Common
Imports melredor.App
Imports melredor

Namespace Shopify
Public Class ShopifyOrderImport
    Inherits ShopifyTask

    Public Overrides ReadOnly Property TaskName() As String
        Get
            Return "Order Import"

        End Get
    End Property

    Sub New(ByVal s As ShopifySettings, ByVal sl As Core_Link_Main)
        MyBase.New(s, sl)
    End Sub

    ''' <summary>
    ''' Holds one order-wide discount allocation. VATno keeps discounts of different VAT types apart
    ''' so each discount line can carry its own VAT type.
    ''' </summary>
    Private Class TotalDiscount
        Public Property Description As String
        Public Property Amount As Decimal
        Public Property VATno As Integer

        ''' <summary>
        ''' Merges entries with equal Description and VATno by summing their Amount, keeping
        ''' first-seen order; e.g. (Summer,1,5), (Summer,1,3), (Summer,2,2) become (Summer,1,8),
        ''' (Summer,2,2). An empty list gives an empty list.
        ''' </summary>
        Public Shared Function Coalesce(ByVal raw As List(Of TotalDiscount)) As List(Of TotalDiscount)
            Dim cooked As New List(Of TotalDiscount)

            For Each raw_disc In raw
                Dim cooked_disc As TotalDiscount = Nothing

                For Each co In cooked
                    If raw_disc.Description = co.Description And raw_disc.VATno = co.VATno Then
                        cooked_disc = co
                        Exit For
                    End If
                Next

                If cooked_disc Is Nothing Then
                    cooked_disc = New TotalDiscount With {
                        .Description = raw_disc.Description,
                        .VATno = raw_disc.VATno,
                        .Amount = 0
                    }
                    cooked.Add(cooked_disc)
                End If

                ' Adds onto the object already held in cooked, so the merged total is kept in the
                ' returned list.
                cooked_disc.Amount += raw_disc.Amount
            Next

            Return cooked
        End Function
    End Class

    ''' <summary>
    ''' Creates a stock item for a SKU with no local match, in group "Shopify" and supplied by
    ''' creditor "shopify", which is created and saved the first time it is needed.
    ''' </summary>
    Private Function StandInProduct(ddx As MelreDorContext, sku As String, name As String, price_incl As Decimal) As Stmaster
        Dim sp As Stmaster

        Dim shopifys = ddx.AllWhereProp(Of Crmaster)("crcode", "shopify")
        Dim shopify As Crmaster

        If shopifys.Count > 0 Then
            shopify = shopifys(0)
        Else
            shopify = New Crmaster With {
                .crcode = "shopify",
                .nameregistered = "Shopify",
                .nametrading = "Shopify"
            }
            ddx.Save(shopify)
        End If

        sp = New Stmaster() With {.__batchmode = True}

        sp._ddx = ddx
        sp.Init(ddx)
        sp.description1 = name
        sp.stcode = sku
        sp.barcode = sku
        sp.setGroup(Stgroups.forName(ddx, "Shopify", Nothing))
        sp.setSupplier(shopify)

        ' The SKU is reused as the supplier stock code unless the shopify supplier already has an
        ' item with that code, in which case a UUID keeps it distinct.
        If Stmaster.findBySupplierStCode(ddx, sku, shopify.creditorno) Is Nothing Then
            sp.supplierstno = sku
        Else
            sp.supplierstno = AppCore.Utils.UUID()
        End If

        sp.use_group_pricing = False
        ' The item is saved and Maintenance called before Main_Unit is touched; the unit's price
        ' settings are then saved on their own.
        ddx.Save(sp)
        sp.Maintenance()

        sp.Main_Unit.pricetype = "F"
        sp.Main_Unit.inc_or_exc = "I"
        sp.Main_Unit.pr1_inc = price_incl
        sp.Main_Unit.pr10_inc = price_incl
        sp.Main_Unit.SpreadPrices()

        ddx.Save(sp.Main_Unit)

        Return sp
    End Function

    Private Function ImportOrder(ByRef ddx As MelreDorContext, ByRef order As Rest.Order) As Qu_Sales_Order
        ' Shortname in most useful form
        Dim cshortname = If(String.IsNullOrWhiteSpace(Shop.ImportedPrefix), "SHOPIFY", Shop.ImportedPrefix)

        ReportProgress(1, String.Format("Import {0}", order.name))

        Dim si As New Qu_Sales_Order
        si.Init(ddx)

        si.webshop_order_id = order.id
        ' With no order number prefix, shop name "demo" and order "#1001" give "Shopify demo
        ' #1001"; with prefix "WEB" they give "WEB #1001".
        If String.IsNullOrWhiteSpace(Shop.OrderNumberPrefix) Then
            si.customer_orderno = String.Format("Shopify {0} {1}", Shop.ShopName, order.name)
        Else
            si.customer_orderno = String.Format("{0} {1}", Shop.OrderNumberPrefix, order.name)
        End If
        si.contact_email = order.email
        Dim contact_number As String = order.phone

        si.note = order.note

        ' Billing address > customer_address
        ' Shipping > customer_delivery_address

        If Not order.billing_address Is Nothing Then
            si.customer_address = order.billing_address.asLines
        End If

        ' Without a shipping address the delivery address copies the billing address, if one was
        ' set.
        If order.shipping_address Is Nothing Then
            If Not String.IsNullOrEmpty(si.customer_address) Then
                si.customer_delivery_address = si.customer_address
            End If
        Else
            si.customer_delivery_address = order.shipping_address.asLines

            ' The order's own phone wins over the shipping address phone.
            contact_number = Utils.coalesce(order.phone, order.shipping_address.phone)
        End If

        If order.customer Is Nothing Then
            ' Cash if no customer

            si.paytype = "C"
        Else
            ' Account if customer present

            si.paytype = "A"

            ' The customer's phone is used only when neither the order nor the shipping address
            ' gave one.
            If String.IsNullOrEmpty(contact_number) And Not String.IsNullOrEmpty(order.customer.phone) Then
                contact_number = order.customer.phone
            End If

            ' Customers are matched through a contact with the order's email; the first match is
            ' used, and no match creates a new customer.
            Dim contacts = Dbcontactdetail.FindByEmail(ddx, order.email)
            If contacts.Count = 0 Then
                Dim cust As New melredor.Customer.Dbmaster

                cust.Init(ddx)
                cust.aktief = True

                cust.name = String.Format("{0} {1}", order.customer.first_name, order.customer.last_name)
                ' Blank first and last names format to a single space, which counts as whitespace.
                ' The code is then generated from the temporary name "ORD #1001", and the name is
                ' replaced by e.g. "SHOPIFY Customer Order #1001".
                If String.IsNullOrWhiteSpace(cust.name) Then

                    cust.name = String.Format("ORD {1}", cshortname, order.name)
                    cust.genDbCode(cshortname)
                    cust.name = String.Format("{0} Customer Order {1}", cshortname, order.name)
                Else
                    cust.genDbCode(cshortname)
                End If

                Dim contact As Dbcontactdetail = cust.Contacts.AddNew
                contact.name = String.Format("{0} {1}", order.customer.first_name, order.customer.last_name)
                contact.emailaddress = Utils.coalesce(order.email, order.customer.email)
                contact.cellno = Utils.coalesce(order.phone, order.customer.phone)

                If Not order.billing_address Is Nothing Then
                    Dim addr As New Dbmasteraddress
                    addr.Init(ddx)
                    addr.addresstypeno = C_Addresstype.Billing(ddx).addresstypeno
                    addr.add1 = order.billing_address.address1
                    addr.add2 = order.billing_address.address2
                    If Not String.IsNullOrEmpty(order.billing_address.country) Then
                        ' The province is looked up only when a country was given, since the
                        ' lookup needs the country number.
                        addr.countryno = C_Country.forName(ddx, order.billing_address.country).countryno

                        If Not String.IsNullOrEmpty(order.billing_address.province) Then
                            addr.provinceno = C_Province.forNameCountry(ddx, order.billing_address.province, addr.countryno).provinceno
                        End If
                    End If
                    addr.zipcode = order.billing_address.zip
                    If Not String.IsNullOrEmpty(order.billing_address.city) Then
                        ' A failed city lookup is swallowed, so the address is still saved without
                        ' a city.
                        Try
                            addr.cityno = C_Town.CityFromNameZip(order.billing_address.city, addr.zipcode, ddx).townno
                        Catch ex As Exception
                            ' ignore
                        End Try
                    End If
                    cust.AddressList.Add(addr)
                End If

                ' The customer is saved before its contacts and addresses are saved.
                ddx.Save(cust)
                cust.Contacts.Save(ddx)
                cust.AddressList.Save(ddx)

                si.setCustomer(cust)
                ' Create new
            Else
                Dim contact = contacts.Item(0)

                si.customerno = contact.custno

                ' An existing contact's cell number is filled only when it is empty and a number
                ' is known, and is never overwritten.
                If String.IsNullOrEmpty(contact.cellno) And Not String.IsNullOrEmpty(contact_number) Then
                    contact.cellno = contact_number
                    ddx.Save(contact)
                End If

                ' Update existing
            End If
            si.contact_name = String.Format("{0} {1}", order.customer.first_name, order.customer.last_name)
            si.contact_number = contact_number
        End If

        ' line items
        ' discounts: line_items for specific items, order for entire order
        Dim discounts As New List(Of TotalDiscount)

        For Each line In order.line_items
            If String.IsNullOrEmpty(line.sku) = True Then line.sku = CType(line.product_id, String)
            Dim stock = Stmaster.findByStCode(ddx, line.sku)

            If stock Is Nothing Then stock = Stmaster.findByBarcode(ddx, line.sku)

            If stock Is Nothing Then
                Try
                    stock = StandInProduct(ddx, line.sku, line.name, line.price)
                Catch dce As DatabaseConstraintException
                    stock = StandInProduct(ddx, Utils.UUID(), line.name, line.price)
                End Try
            End If

            Dim li = si.addLine(ddx, stock.stockno, stock.main_unitno)
            li.description = line.name

            li.quantity = line.quantity

            ' Taxable lines keep the default VAT type; other lines get the tax system's
            ' not-applicable type.
            If line.taxable Then
            Else
                li.vattypeno = si.Taxsystem.NotApplicable().vatno
            End If

            ' The unit price is net of the line's discount spread per unit: price 100,
            ' total_discount 30 and quantity 3 give 90. The inclusive or exclusive field is chosen
            ' to match the order.
            If order.taxes_included Then
                li.unitprice_inc = line.price - (line.total_discount / line.quantity)
            Else
                li.unitprice_exc = line.price - (line.total_discount / line.quantity)
            End If

            ' Process line level discounts

            For Each discount_alloc In line.discount_allocations
                ' Find parent discount application & check target
                Dim disc = order.discount_applications(discount_alloc.discount_application_index)

                ' only discounts that target all lines are collected for now
                If disc.target_selection = "all" Then
                    ' The VAT type is taken from the line so the merged discount line carries the
                    ' same VAT as the items it reduces.
                    Dim td As New TotalDiscount
                    td.Description = disc.description
                    td.Amount = discount_alloc.amount
                    td.VATno = li.vattypeno

                    discounts.Add(td)
                End If
            Next
        Next

        ' Coalesce discounts and add discount lines
        For Each d In TotalDiscount.Coalesce(discounts)
            ' Each merged discount becomes one line on the configured discount stock item, with no
            ' unit and an inclusive price.
            Dim li = si.addLine(ddx, Shop.DiscountItemStockNo, Nothing)
            li.description = String.Format("Discount {0}", d.Description)
            li.vattypeno = d.VATno
            li.unitprice_inc = d.Amount
        Next

        ' Shipping lines
        For Each sl In order.shipping_lines
            ' Each shipping line uses the configured shipping stock item at its discounted price,
            ' priced inclusive.
            Dim li = si.addLine(ddx, Shop.ShippingItemStockNo, Nothing)
            li.description = sl.title
            li.unitprice_inc = sl.discounted_price
        Next

        ' Calc runs before saving so that total_inc is set for the save and for the comparison
        ' below.
        si.Calc()
        ddx.Save(si)
        si.Details.Save(ddx)

        ' A total that differs from Shopify's is only reported as a notice; the order is still
        ' kept.
        If Convert.ToDouble(si.total_inc) <> CDbl(order.total_price) Then
            Notices.Add(String.Format("Totals differ - SI #{0} = {1:n2} vs Shopify {2} = {3:n2}", si.salesorderno, si.total_inc, order.name, order.total_price))
        End If

        Return si
    End Function

    Public Overrides Sub Run(ByVal ddx As MelreDorContext)
        Dim api = GetAPIClient()

        Dim orders As List(Of Order)
        ' The link lookup maps Shopify order ids to local sales orders, so orders already imported
        ' are skipped on later runs.
        Dim orl = ShopLink.GetLinkLookup(ddx, Core_Link_Entitytype.SalesOrder)

        ReportProgress(1, "Getting Shopify Orders")
        orders = api.GetOrders(Shop.OrderImportStartDate)

        If CancellationRequested Then Return

        Dim count = 0
        For Each order In orders
            count += 1
            ReportTaskProgressNonPerc(orders.Count, count, "Order Import")

            If Not Shop.OrderImportStartDate Is Nothing Then
                ' Orders created before the start date are skipped here as well, whatever the API
                ' returned.
                If Shop.OrderImportStartDate > order.created_at Then Continue For
            End If

            Try
                ' Get or create the link for the sales order
                Dim link = orl.GetOrCreateLinkByRemoteID(ddx, order.id)
                If Not link.HasLocalID Then
                    ' The order and its link are saved between BeginSave and EndSave, so a failure
                    ' in either is rolled back together in the handler.
                    ddx.BeginSave(False, False, Nothing, Nothing)

                    ' Create new order
                    Dim si = ImportOrder(ddx, order)

                    link.remote_ref = order.order_number
                    link.local_id = si.salesorderno
                    link.local_salesorderno = si.salesorderno
                    ddx.Save(link)
                    ddx.EndSave(False)
                End If
            Catch ex As Exception
                ' A failed order is rolled back and recorded in Notices and Exceptions, and the
                ' loop moves on to the next order.
                ddx.RollbackTransaction()
                Notices.Add(String.Format("Shopify Order {0} could not be imported", order.order_number))
                Exceptions.Add(ex)
            End Try

            ' Cancellation is checked after each order, so an order already being imported is
            ' finished or rolled back first.
            If CancellationRequested Then Exit For
        Next
    End Sub

End Class
End Namespace
