' Imports WooCommerce orders as local sales orders and sends local status and tracking changes
' back to the shop. Run fetches the order list through the API client. For each order it finds or
' creates a link association keyed on the remote order id. Unlinked orders in processing or
' on-hold become sales orders through ImportOrder, and linked ones go to UpdateOrder. ImportOrder
' finds or creates the customer by billing email and matches each line item to a stock item,
' falling back to StandInProduct. Each order is saved in its own BeginSave/EndSave pair and rolled
' back on any exception, which is collected without stopping the loop.
Imports MelreDor
Imports System.Xml.Serialization
Imports FirebirdSql.Data.FirebirdClient
Imports System.Linq
Imports MelreDor.Quote
Imports MelreDor.Supplier
Imports Newtonsoft.Json


Namespace Woocommerce
Public Class WooCommerceOrders
    Inherits Integrations.Woocommerce.WooCommerceTask

    Public Overrides ReadOnly Property TaskName() As String
        Get
            Return "Order Import"
        End Get
    End Property

    Public Sub New(ByVal s As Settings, ByVal sl As MelreDor.App.Core_Link_Main)
        MyBase.New(s, sl)
    End Sub

    ''' <summary>
    ''' Returns a stock item for a line that matched nothing. The existing-item lookup runs only
    ''' when sku is empty, using the name as the code. Otherwise it goes straight to creating a new
    ''' item whose stock code and barcode are both the sku. The item is attached to a shared
    ''' "woocommerce" supplier, which is created on first use.
    ''' </summary>
    Private Function StandInProduct(ByVal ddx As MelreDor.MelreDorContext, ByVal sku As String, ByVal name As String) As MelreDor.Stock.Stmaster


        If String.IsNullOrEmpty(sku) = True Then
            sku = name

            Dim found = Stock.Stmaster.findByStCode(ddx, sku)
            If found Is Nothing = True Then
                found = Stock.Stmaster.findByBarcode(ddx, sku)
            End If
            If found Is Nothing = False Then
                Return found
            End If
        End If


        ' Only the first supplier with crcode "woocommerce" is used, so duplicates do not matter
        ' here.
        Dim sl As MelreDorBindingList(Of Supplier.Crmaster) = ddx.AllWhereProp(Of Supplier.Crmaster)("crcode", "woocommerce")
        Dim s As Supplier.Crmaster
        If sl.Count > 0 Then
            s = sl(0)
        Else
            s = New Supplier.Crmaster
            s.crcode = "woocommerce"
            s.nameregistered = "woocommerce"
            s.nametrading = "woocommerce"
            ddx.Save(s)
        End If
        Dim p As New Stock.Stmaster
        p.__batchmode = True
        p._ddx = ddx
        p.Init(ddx)
        p.description1 = name
        p.stcode = sku
        p.barcode = sku


        'We don't really CARE - we're just using the woocommerce group to track it
        p.setGroup(Stock.Stgroups.forName(ddx, "woocommerce"))
        p.setSupplier(s)

        ' The supplier stock number is the sku unless another item from this supplier already uses
        ' it. In that case a UUID is used so the two items stay distinct.
        Dim s1 As Stock.Stmaster = Stock.Stmaster.findBySupplierStCode(ddx, sku, s.creditorno)
        If s1 Is Nothing Then
            p.supplierstno = sku
        Else
            p.supplierstno = AppCore.Utils.UUID
        End If

        ' Save comes before Maintenance, so Maintenance runs on the stored item.
        ddx.Save(p)
        p.Maintenance()

        Return p
    End Function

    ''' <summary>
    ''' Builds and saves a sales order from one WooCommerce order: header fields, customer, item
    ''' lines, then coupon and shipping lines. It then compares the calculated total with the shop's
    ''' total. Run supplies the open transaction and stores the association afterwards.
    ''' </summary>
    Private Function ImportOrder(ByRef ddx As MelreDorContext, ByRef order As Order) As MelreDor.Quote.Qu_Sales_Order

        ' This prefix seeds generated customer codes only. It does not affect order numbers, which
        ' use OrderNumberPrefix below.
        Dim prefix As String
        If String.IsNullOrWhiteSpace(ShopSettings.ImportedPrefix) = True Then
            prefix = "WC-"
        Else
            prefix = ShopSettings.ImportedPrefix
        End If

        ReportProgress(1, String.Format("Import {0}", order.number))
        Dim so As New MelreDor.Quote.Qu_Sales_Order
        so.Init(ddx)
        so.webshop_order_id = order.id
        ' Without a prefix the customer order number is, for example, "WC shop.example 1234". The
        ' _po_number or mypo metadata further down can replace it.
        If String.IsNullOrWhiteSpace(ShopSettings.OrderNumberPrefix) Then
            so.customer_orderno = String.Format("WC {0} {1}", ShopSettings.ShopURL, order.number)
        Else
            so.customer_orderno = String.Format("{0} {1}", ShopSettings.OrderNumberPrefix, order.number)
        End If

        ' The WooCommerce status text, such as "processing", is mapped by name to a local status.
        so.salesorderstatusno = MelreDor.Quote.Qu_Sales_Order_Status.ForName(ddx, order.status).salesorderstatusno

        so.contact_email = order.billing.email
        so.contact_number = order.billing.phone
        so.note = order.customer_note
        ' The payment method title is appended on a new line after the customer note.
        so.note = String.Format("{0}" & vbCrLf & "Payment:{1}", so.note, order.payment_method_title)
        so.paytype = "A"

        ' Customers are matched only by billing email. With several matches, the first contact's
        ' customer is used and its stored details are left as they are.
        Dim chl = Customer.Dbcontactdetail.FindByEmail(ddx, order.billing.email)
        If chl.Count = 0 Then
            Dim m As New MelreDor.Customer.Dbmaster
            m.Init(ddx)
            m.aktief = True
            m.name = String.Format("{0} {1}", order.billing.first_name, order.billing.last_name)
            m.genDbCode(prefix)
            Dim c As Customer.Dbcontactdetail = m.Contacts.AddNew
            c.name = String.Format("{0} {1}", order.billing.first_name, order.billing.last_name)
            c.emailaddress = order.billing.email
            c.cellno = order.billing.phone

            If order.billing Is Nothing = False Then
                Dim AB As New MelreDor.Customer.Dbmasteraddress
                AB.Init(ddx)
                AB.addresstypeno = Common.C_Addresstype.Billing(ddx).addresstypeno
                AB.add1 = order.billing.address_1
                AB.add2 = order.billing.address_2
                ' A province is looked up only when a country is given, because it is resolved
                ' within that country.
                If String.IsNullOrEmpty(order.billing.country) = False Then
                    AB.countryno = Common.C_Country.forName(ddx, order.billing.country).countryno

                    If String.IsNullOrEmpty(order.billing.state) = False Then
                        AB.provinceno = Common.C_Province.forNameCountry(ddx, order.billing.state, AB.countryno).provinceno
                    End If
                End If
                AB.zipcode = order.billing.postcode
                If String.IsNullOrEmpty(order.billing.city) = False Then
                    ' A city that cannot be resolved from name and zip leaves cityno unset and
                    ' does not fail the import.
                    Try
                        AB.cityno = Common.C_Town.CityFromNameZip(order.billing.city, AB.zipcode, ddx).townno
                    Catch ex As Exception
                        'City not mapped
                    End Try
                End If
                m.AddressList.Add(AB)
            End If
            ' The customer record is saved before its contacts and addresses.
            ddx.Save(m)
            m.Contacts.Save(ddx)
            m.AddressList.Save(ddx)
            so.setCustomer(m)
        Else
            'Just set it - no reason to mess with the address
            so.customerno = chl(0).custno
        End If

        ' When this setting is on, the order's address fields are not filled from the WooCommerce
        ' billing and shipping data.
        If ShopSettings.OrderImportUseSICustomerAddress = True Then

        Else
            so.customer_address = order.billing.asLines
            so.customer_delivery_address = order.shipping.asLines
        End If

        so.contact_name = String.Format("{0} {1}", order.billing.first_name, order.billing.last_name)

        If order.meta_data Is Nothing = False Then
            ' When both keys are present, whichever comes later in the metadata decides the
            ' customer order number.
            For Each m As MetaData In order.meta_data
                If m.key = "_po_number" Then
                    so.customer_orderno = m.value
                End If
                If m.key = "mypo" Then
                    so.customer_orderno = m.value
                End If
            Next
        End If

        For Each li In order.line_items
            'Check if we can find the item of the SKU
            If String.IsNullOrEmpty(li.sku) Then
                ' This overwrites the sku on the order object itself, so StandInProduct receives
                ' the name as its sku.
                li.sku = li.name
            End If
            Dim unitnoo As Integer? = Nothing
            Dim p As Stock.Stmaster = Stock.Stmaster.findByStCode(ddx, li.sku)
            If p Is Nothing Then
                p = Stock.Stmaster.findByBarcode(ddx, li.sku)
            End If
            If p Is Nothing Then
                If li.sku.Contains("$") Then
                    Dim s() As String = li.sku.Split("$"c)
                    If s.Length >= 2 Then
                        Dim sku As String = s(0)
                        Dim size As String = s(1)
                        p = Stock.Stmaster.findByStCode(ddx, sku)
                        If p Is Nothing = False Then
                            p.Units.Load()
                            ' If several units share the name, the last one wins. If none matches,
                            ' unitnoo stays empty and the main unit is used below.
                            For Each u In p.Units
                                If u.unit_name = size Then
                                    unitnoo = u.priceno
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            If p Is Nothing Then
                p = StandInProduct(ddx, li.sku, li.name)
            End If

            If unitnoo Is Nothing Then
                unitnoo = p.main_unitno
            End If
            Dim line = so.addLine(ddx, p.stockno, unitnoo)
            line.description = li.name
            line.quantity = li.quantity
            ' A line with no tax gets the not-applicable VAT type. Otherwise the line keeps the
            ' type addLine gave it.
            If li.total_tax = 0 Then
                line.vattypeno = so.Taxsystem.NotApplicable.vatno
            End If

            If ShopSettings.OrderImportUseLocalPricing = True Then
            Else
                ' The exclusive unit price comes from the pre-discount subtotal. For example, a
                ' subtotal of 30 for quantity 3 gives 10.
                line.unitprice_exc = li.subtotal / li.quantity
            End If


        Next

        ' Each coupon becomes a line on the configured discount item. Its inclusive price is
        ' discount plus discount tax, for example 10 + 1.50 = 11.50.
        For Each cl As CouponLine In order.coupon_lines

            Dim line = so.addLine(ddx, ShopSettings.DiscountItemStockNo, Nothing)
            line.description = String.Format("Coupon {0}", cl.code)
            line.unitprice_inc = cl.discount + cl.discount_tax

        Next

        ' Each shipping method becomes a line on the configured shipping item, priced exclusive of
        ' tax at its total.
        For Each sl As ShippingLine In order.shipping_lines

            Dim line = so.addLine(ddx, ShopSettings.ShippingItemStockNo, Nothing)
            line.description = sl.method_title
            If sl.total_tax = 0 Then
                line.vattypeno = so.Taxsystem.NotApplicable.vatno
            End If
            line.unitprice_exc = sl.total

        Next

        ' Calc runs before saving so the stored header carries the computed totals. The header is
        ' saved before its detail lines.
        so.Calc()
        ddx.Save(so)
        so.Details.Save(ddx)

        If ShopSettings.OrderImportUseLocalPricing = True Then
            'order.total will differ - leave the order auto totals.
        Else
            'This is the remote total Price for the order in the export currency
            If Math.Abs(so.total_inc - order.total) > 0.01 Then
                Notices.Add(String.Format("Totals differ - SI #{0} = {1:n2} vs WooCommerce {2} = {3:n2}", so.salesorderno, so.total_inc, order.number, order.total))
            End If
        End If
        Return so
    End Function

    ''' <summary>
    ''' Pushes the local status and delivery tracking number onto the remote order. It calls the API
    ''' only when one of them actually changed.
    ''' </summary>
    Private Sub UpdateOrder(ByRef ddx As MelreDorContext, ByRef order As Order, ByVal assoc As App.Core_Link_Assoc)
        ' Associations without a local sales order are ignored.
        If assoc.local_salesorderno Is Nothing Then
            Return
        End If

        ReportProgress(1, String.Format("Update {0}", order.number))

        Dim so As MelreDor.Quote.Qu_Sales_Order = ddx.Load(Of MelreDor.Quote.Qu_Sales_Order)(assoc.local_salesorderno.Value)


        ' These are the status values the shop accepts. The local status description, lower-cased,
        ' must match one of them exactly.
        Dim option_status As New List(Of String)({"pending", "processing", "on-hold", "completed", "cancelled", "refunded", "failed", "trash"})
        Dim modified As Boolean = False
        If so.salesorderstatusno Is Nothing = False Then
            so.loadSalesorderstatus()

            ' An empty or invalid status description returns early, so the tracking number is not
            ' sent either.
            If String.IsNullOrEmpty(so.Salesorderstatus.description) Then Return

            Dim desired_status As String = so.Salesorderstatus.description.ToLowerInvariant
            If option_status.Contains(desired_status) = False Then
                Notices.Add(String.Format("Sales Order #{0} WCRef:{1} - Invalid WC Status '{2}' Valid values are {3}", so.salesorderno, order.number, desired_status, String.Join(",", option_status)))
                Return
            End If
            If order.status <> desired_status Then
                order.status = desired_status
                modified = True
            End If
        End If
        If String.IsNullOrEmpty(so.customer_delivery_trackingno) = False Then
            ' The tracking number is stored in the "delivery_trackingno" metadata entry. The entry
            ' is added if the order does not have one yet.
            Dim trackingno As MetaData = order.FindMetaByKey("delivery_trackingno")
            If trackingno Is Nothing Then
                trackingno = New MetaData
                trackingno.key = "delivery_trackingno"
                order.meta_data.Add(trackingno)
            End If
            If Not (trackingno.value = so.customer_delivery_trackingno) Then
                trackingno.value = so.customer_delivery_trackingno
                modified = True
            End If

        End If


        If modified = True Then
            Dim client = GetAPIClient()
            client.UpdateOrder(order)
        End If


    End Sub

    ''' <summary>
    ''' Fetches orders from OrderImportStartDate onwards and imports or updates each one. It then
    ''' moves the start date forward, unless cancellation cut the run short.
    ''' </summary>
    Public Overrides Sub Run(ByVal ddx As MelreDor.MelreDorContext)

        Dim client = GetAPIClient()

        Dim link As App.CoreLinkLookup = Me.ShopLink.GetLinkLookup(ddx, MelreDor.App.Core_Link_Entitytype.SalesOrder)

        ReportProgress(1, "Getting Orders")

        Dim orders As List(Of Order) = client.GetOrderList(ShopSettings.OrderImportStartDate, Sub(m) ReportProgress(1, String.Format("Getting Orders {0}", m)))

        If CancellationRequested = True Then
            Return
        End If

        ' Nothing for a Date is its minimum value, so the test after the loop is true only if at
        ' least one order passed the date filter.
        Dim latest_order_date As Date = Nothing

        Dim i As Integer = 0
        For Each w As Order In orders
            i += 1
            ReportTaskProgressNonPerc(orders.Count, i, "Order")
            ' Orders created before the start date are skipped again here, even though the date
            ' was also passed to GetOrderList.
            If ShopSettings.OrderImportStartDate Is Nothing = False Then
                If ShopSettings.OrderImportStartDate > w.date_created Then
                    Continue For
                End If
            End If
            ' The newest date counts every order that passes the filter, whether or not it is
            ' imported or updated.
            If w.date_created > latest_order_date Then
                latest_order_date = w.date_created
            End If
            Try
                ddx.BeginSave()
                Dim assoc As App.Core_Link_Assoc = link.GetOrCreateLinkByRemoteID(ddx, w.id)
                If assoc.HasLocalID = False Then
                    If ShopSettings.ImportOrders = True Then
                        ' Only processing and on-hold orders are imported. Other statuses leave
                        ' the association without a local id, so the order is reconsidered on
                        ' later runs.
                        If w.status = "processing" OrElse w.status = "on-hold" Then
                            Dim so As MelreDor.Quote.Qu_Sales_Order = ImportOrder(ddx, w)
                            'Require the ReportNumber of the WooCommercial
                            assoc.remote_ref = w.number
                            assoc.local_id = so.salesorderno
                            assoc.local_salesorderno = so.salesorderno

                            ddx.Save(assoc)
                        End If
                    End If
                Else
                    If ShopSettings.UpdateOrders = True Then
                        UpdateOrder(ddx, w, assoc)
                    End If
                End If
                ddx.EndSave()
            Catch ex As WooCommerceException
                ddx.RollbackTransaction()
                Me.Exceptions.Add(New MelreDor.InvalidBizException(String.Format("Order '{0}' {1}", w.number, ex.Message)))
            Catch ex As Exception
                ddx.RollbackTransaction()
                Me.Exceptions.Add(ex)
            End Try

            ' Cancellation is checked between orders, so the order in progress is always finished
            ' or rolled back first.
            If CancellationRequested = True Then
                Return
            End If
        Next

        If latest_order_date > Nothing Then
            'Will pick up anything that is was in processing but has been since completed.
            ShopSettings.OrderImportStartDate = latest_order_date.AddDays(-30)
            SiteSync.SaveShopSettings(ShopLink, ShopSettings, ddx)
        End If

    End Sub


End Class
End Namespace
