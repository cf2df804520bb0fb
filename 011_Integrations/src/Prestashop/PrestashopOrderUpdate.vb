' Two web-service items keep PrestaShop and local sales data in step. PrestashopOrderStatus links
' each PrestaShop order state to a local sales order status, matching on the trimmed lowercase
' name and creating the local status when no name matches. PrestashopOrderUpdate works the other
' way: for each listed PrestaShop order already linked to a local sales order, it pushes the local
' tracking number to the order's carriers and posts an order history entry when the local status
' differs. The update item reads the status mapping held by PrestashopOrderStatus and the order
' mapping held by PrestashopOrderImport. Per-order failures are queued as notices instead of being
' thrown.
Imports System.Xml.Linq
Imports melredor.Quote
Imports melredor.App
Imports melredor

Namespace Prestashop

Public Class PrestashopOrderUpdate
    Inherits ImportOnlyItem(Of Qu_Sales_Order)

    ''' <summary>
    ''' Links local sales orders to PrestaShop order IDs; it is filled in Pre from the order import
    ''' item.
    ''' </summary>
    Dim psmapOrder As Core_Prestashop_LinkMapper(Of Qu_Sales_Order)
    Dim psmapOrderStatus As Core_Prestashop_LinkMapper(Of Qu_Sales_Order_Status)
    Dim psConfig As PrestashopConfig

    ''' <summary>
    ''' The list URL set here is replaced in Pre before any order is listed.
    ''' </summary>
    Public Sub New(main As Prestashop)
        MyBase.New(main)
        URL_list = "/orders?display=full"
        XML_list_elm = "order"
        Title = "Sales Order Update"
    End Sub

    Public Overrides Sub Setup(ddx As melredor.MelreDorContext)
    End Sub


    ''' <summary>
    ''' Narrows the order list to the id, current_state and shipping_number fields, starting at the
    ''' configured order number.
    ''' </summary>
    Private Sub PrestashopOrderUpdate_Pre(ddx As melredor.MelreDorContext) Handles Me.Pre
        psmapOrderStatus = ImporterMain.Resolve(Of PrestashopOrderStatus).Mapping
        psmapOrder = ImporterMain.Resolve(Of PrestashopOrderImport).Mapping

        psConfig = ImporterMain.Resolve(Of PrestashopConfig)

        Dim config_start = ddx.Config.getConfigInt("integrate.prestashop.order.start")
        ' Upper bound is the highest linked PrestaShop ID but never below the start; e.g. start
        ' 100 and highest 250 give [100,250], highest 40 gives [100,100].
        Dim config_end = Math.Max(psmapOrder.HighestPrestashopID, config_start)
        Dim ps_config = ImporterMain.Resolve(Of PrestashopConfig)
        If ps_config.PSVersion >= New Version(1, 6, 0) Then
            Me.URL_list = String.Format("/orders?display=[id,current_state,shipping_number]&filter[id]=[{0},{1}]", config_start, config_end)
        Else
            ' Older versions use a greater-than filter, so start-1 keeps the start itself (100
            ' becomes >[99]); there is no upper bound.
            Me.URL_list = String.Format("/orders?display=[id,current_state,shipping_number]&sort=[id_ASC]&filter[id]=>[{0}]", config_start - 1)
        End If
    End Sub

    Private Sub PrestashopOrderUpdate_Process(ddx As MelreDorContext, xml As Xml.Linq.XElement) Handles Me.Process

        ' px is the empty namespace, so these names serialize unqualified; p1 is the xmlns
        ' namespace, so nsXLink yields an xmlns:xlink declaration.
        Dim px As XNamespace = XNamespace.Get("")
        Dim p1 As XNamespace = XNamespace.Get("http://www.w3.org/2000/xmlns/")
        Dim nsPS As XName = px.GetName("prestashop")
        Dim nsXLink = p1.GetName("xlink")
        Dim nsOrderHistory As XName = px.GetName("order_history")
        Dim nsOrderStateID As XName = px.GetName("id_order_state")
        Dim nsOrderID As XName = px.GetName("id_order")

        Dim new_xml As String, url As String
        ' Read before the Try so the outer Catch can name the order.
        Dim presta_id As String = CStr(xml.Element("id"))
        Try
            Dim current_state As String = CStr(xml.Element("current_state"))
            Dim stateurl As String = CStr(xml.Element("current_state").Attribute("{http://www.w3.org/1999/xlink}href"))

            Dim hts_tracking_number As String = CStr(xml.Element("shipping_number"))

            'Does the record exist?
            If Not psmapOrder.ContainsValue(presta_id) Then
                ' PrestaShop orders with no local link are skipped without a notice.
                Return
            End If
            Dim so = psmapOrder.LocalObByPsID(ddx, presta_id)

            ' Without a local status nothing can be compared, so the order is skipped, tracking
            ' number included.
            If so.salesorderstatusno Is Nothing Then
                ImporterMain.Notices.Enqueue(String.Format("Order Update: prestaOrderID {0} could not update - Sales Order Status not set", presta_id))
                Exit Sub
            End If
            so.loadSalesorderstatus(False, False)
            ' Nothing when the PrestaShop state has no local mapping; the status check below
            ' treats that as a difference.
            Dim hts_state As Qu_Sales_Order_Status = psmapOrderStatus.LocalObByPsID(ddx, current_state)
            Dim hts_current_State As Qu_Sales_Order_Status = so.Salesorderstatus

            ' Pushes only when the local number is non-empty and differs from PrestaShop's, so an
            ' empty local value never clears PrestaShop's.
            If Not String.IsNullOrEmpty(so.customer_delivery_trackingno) AndAlso so.customer_delivery_trackingno <> hts_tracking_number Then

                ReportProgress(_mcount, _current_idx, "Updating shipping tracking number on carrier...")

                Dim url_carriers = ImporterMain.buildAPIUrl("order_carriers?filter[id_order]={0}&display=[id]", presta_id)
                Dim xml_carriers = ImporterMain.WebGet(url_carriers, 0, 5)
                ' Every id element in the response is taken as a carrier; each carrier is fetched,
                ' its tracking_number replaced and the whole record PUT back.
                Dim lst_order_ids = (From row In xml_carriers.Descendants("id") Select row.Value).ToList
                For Each carrierID In lst_order_ids
                    Dim url_process = ImporterMain.buildAPIUrl("/order_carriers/{0}?sendemail=1", carrierID)
                    Dim xml_carrier = ImporterMain.WebGet(url_process, 0, 5)
                    xml_carrier.Element("order_carrier").Element("tracking_number").SetValue(so.customer_delivery_trackingno)
                    new_xml = xml_carrier.ToString
                    Try
                        ImporterMain.WebPut(url_process, new_xml, 0, 5)
                    Catch ex As Exception
                        ' A failed carrier only queues a notice; the remaining carriers are still
                        ' updated.
                        ImporterMain.Notices.Enqueue(String.Format("Sales Order ({0}) could not update tracking number - {1}", so.salesorderno, ex.Message))
                    End Try


                Next
                ' Below 1.6 the order's own shipping_number field is also written.
                If psConfig.PSVersion < System.Version.Parse("1.6") Then
                    ReportProgress(_mcount, _current_idx, "Updating shipping tracking number on order...")
                    url = ImporterMain.buildAPIUrl("/orders/{0}", presta_id)
                    Dim xml_so_en = ImporterMain.WebGet(url, 0, 5)
                    xml_so_en.Element("order").Element("shipping_number").SetValue(so.customer_delivery_trackingno)
                    new_xml = xml_so_en.ToString
                    Try
                        ImporterMain.WebPut(url, new_xml, 0, 5)
                    Catch ex As Exception
                        ImporterMain.Notices.Enqueue(String.Format("Sales Order 1.6 ({0}) could not update tracking number - {1}", so.salesorderno, ex.Message))
                    End Try
                End If

            End If

            ' A status is posted when PrestaShop's state maps to a different local status or has
            ' no mapping at all.
            If hts_state Is Nothing OrElse hts_state.salesorderstatusno <> hts_current_State.salesorderstatusno Then
                ' The mapping is keyed by local status number; Item returns the matching
                ' PrestaShop state ID.
                If psmapOrderStatus.ContainsKey(hts_current_State.salesorderstatusno) Then
                    Dim psStatusNo As Integer = psmapOrderStatus.Item(hts_current_State.salesorderstatusno)
                    ReportProgress(_mcount, _current_idx, "Updating status...")

                    ' Builds prestashop > order_history > id_order_state and id_order, the body
                    ' for creating a history entry.
                    Dim e1 = New XElement(nsPS)

                    e1.Add(New XAttribute(nsXLink, "http://www.w3.org/1999/xlink"))
                    e1.Add(New XElement(nsOrderHistory, New XElement(nsOrderStateID, psStatusNo), New XElement(nsOrderID, presta_id)))  '<!-- Order State ID -->
                    new_xml = e1.ToString

                    url = ImporterMain.buildAPIUrl("/order_histories?sendemail=1")

                    Try
                        ' POSTing a new history entry changes the order's state; sendemail=1 is
                        ' passed in the query.
                        ImporterMain.WebPost(url, new_xml, 0, 5)
                    Catch ex As Exception

                        ImporterMain.Notices.Enqueue(String.Format("Sales Order ({0}) could not update order status - {1}", so.salesorderno, ex.Message))
                    End Try

                Else
                    ' PrestashopOrderStatus links states by name, so a same-named PrestaShop state
                    ' becomes mapped on its next run.
                    ImporterMain.Notices.Enqueue(String.Format(
                        "Sales Order ({0}) has order status ({1}) that does not exist in prestashop. " _
                        & "Choose other status OR create status on prestashop with SAME name",
                     so.salesorderno, hts_current_State.description))
                End If

            End If

        Catch ex As Exception

            ' Catches any other failure, such as a missing element, and queues the full exception
            ' text.
            ImporterMain.Notices.Enqueue(String.Format("Sales Order (psref:{0}) could not update exception - {1}", presta_id, ex.ToString))
        End Try


    End Sub

End Class


''' <summary>
''' Links PrestaShop order states to local sales order statuses; its Mapping is also read by
''' PrestashopOrderUpdate.
''' </summary>
Public Class PrestashopOrderStatus
    Inherits ImportOnlyItem(Of Qu_Sales_Order_Status)

    Public Mapping As Core_Prestashop_LinkMapper(Of Qu_Sales_Order_Status)
    ''' <summary>
    ''' Local statuses keyed by trimmed lowercase description; when names repeat, the last one
    ''' listed wins.
    ''' </summary>
    Private Property MappingS As New Dictionary(Of String, Qu_Sales_Order_Status)

    Public Sub New(main As Prestashop)
        MyBase.New(main)
        '/api/order_states?display=full
        Mapping = New Core_Prestashop_LinkMapper(Of Qu_Sales_Order_Status) _
        ("Qu_Sales_Order_Status", "order_state", ImporterMain.siteno)
        URL_list = "/order_states?display=full"
        XML_list_elm = "order_state"
        Title = "Sales Order Status"
    End Sub

    Public Overrides Sub Setup(ddx As melredor.MelreDorContext)
        Mapping.retrieve(ddx)
    End Sub


    Private Sub PrestashopOrderStatus_Pre(ddx As MelreDorContext) Handles Me.Pre
        ' Reloads the mapping and rebuilds the name lookup from every local status before states
        ' are processed.
        Mapping.retrieve(ddx)
        Dim q = New MelreDorQuery(Of Qu_Sales_Order_Status)(ddx)
        q.Run()

        Dim itemtext As String
        For Each Item In q.List
            itemtext = Item.description.ToLowerInvariant.Trim
            MappingS(itemtext) = Item
        Next
    End Sub

    Private Sub PrestashopOrderStatus_Process(ddx As MelreDorContext, xml As Xml.Linq.XElement) Handles Me.Process
        Dim ID As String = CStr(xml.Element("id"))
        ' Only the first language element of the name is used.
        Dim descr_full As String = CStr(xml.Element("name").Element("language"))
        Dim descr = descr_full.ToLowerInvariant.Trim
        Dim Obj As Qu_Sales_Order_Status = Nothing


        'Loop through existing mappings and see if any apply
        If Mapping.ContainsValue(ID) Then
            ' A state already linked is left alone, even if its name has since changed.
            Return
        Else
            'Find object with name = descr
            If MappingS.ContainsKey(descr) Then
                ' Matching ignores case and outer spaces, e.g. " Shipped " matches a local
                ' "shipped".
                Obj = MappingS(descr)
            Else
                'Still not found
                Obj = New Qu_Sales_Order_Status
                Obj._ddx = ddx
                ' The new status keeps PrestaShop's original casing; saving it first gives it the
                ' salesorderstatusno used for the link.
                Obj.description = descr_full

                ddx.Save(Obj)

            End If

            ' Records local status number to PrestaShop state ID, the pair PrestashopOrderUpdate
            ' looks up in both directions.
            Mapping.setMap(ddx, CStr(Obj.salesorderstatusno), ID, Nothing)

        End If

    End Sub


End Class
End Namespace
