' Pulls orders from brisaVex and creates local sales orders from them. In the remote order list,
' each entry is a customer number, a dash and a remote reference, with an href to the full order.
' Entries already mapped by Core_Brisavex_SubscribeLookup are skipped. Each new order is
' deserialized into the same OrderPayload type the publisher writes and built into a sales order
' inside one save. Its remote-to-local mapping is stored in that same save, so a rollback leaves
' the order to be retried next run. Nothing runs when the brisavex.publish.apikey setting is
' empty.
Imports System.Xml.Linq
Imports melredor.App
Imports melredor.DD

Namespace brisaVex

Public Class Order_Subscribe
    Inherits melredor.MaintenanceBase
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Order Subscribe"
        End Get
    End Property
    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        Dim apikey = ddx.Config.getConfigStr("brisavex.publish.apikey")
        If String.IsNullOrEmpty(apikey) Then Return

        Dim entityTypeOrder = Core_Brisavex_Entitytype.Order(ddx)

        Dim client As New brisaVexClient
        client.setAuth(apikey, apikey)
        Dim progressor As New Progressor(Me)
        progressor.Add(2)

        'Fetch list from brisaVex
        progressor.StepOne("Get Orders")
        Dim lookup As New melredor.App.Core_Brisavex_SubscribeLookup
        lookup.Run(ddx, entityTypeOrder, 0, 0)

        'Fetch Orders that have not been processed
        Dim xmlstr = client.WebGetNoCache(client.BuildURL({"order"}))
        Dim rootXml = XElement.Parse(xmlstr)
        progressor.BeginLevel(Nothing)
        progressor.Add(rootXml.Elements("order").Count)
        For Each xitem In rootXml.Elements("order")
            progressor.StepOne(msg:="")
            Dim remoteID = xitem.Value
            ' For 42-1007, custno is 42 and remoteOrderNo is 1007, while the whole text stays the
            ' remote ID. CInt throws on a non-numeric prefix, and because this happens outside the
            ' Try the run ends.
            Dim cparts = xitem.Value.Split("-"c)
            Dim href = xitem.Attribute("href").Value
            Dim custno = CInt(cparts(0))
            Dim remoteOrderNo = cparts(1)
            If lookup.ByRemoteID(ddx, remoteID) IsNot Nothing Then
                If CancellationRequested Then Exit Sub
                Continue For
            Else
                progressor.StepZero(msg:=String.Format("Get Order CustRef {0}", remoteOrderNo))
                xmlstr = client.WebGetNoCache(client.BuildURL({"order", href}))
                progressor.StepZero(msg:=String.Format("Processing Order CustRef {0}", remoteOrderNo))

                Dim deserializer As New ServiceStack.Text.XmlSerializer
                Dim payload = deserializer.DeserializeFromString(Of OrderPayload)(xmlstr)

                ' The reference from the split is used only for progress text; the payload's
                ' orderno is what the sales order stores.
                remoteOrderNo = payload.orderno
                ddx.BeginSave()
                Try
                    Dim ln As New melredor.Quote.Qu_Sales_Order
                    ln.Init(ddx)
                    ln.paytype = "A" 'Cash ...  force otherwise it asks for addiontional repno
                    ln.customerno = custno
                    ln.customer_orderno = remoteOrderNo
                    ln.loadCustomer()
                    ' When the customer has a rep, that employee becomes both the rep and the
                    ' employee on the order.
                    If ln.Customer.rep_empno IsNot Nothing Then
                        ln.repno = ln.Customer.rep_empno.Value
                        ln.employeeno = ln.Customer.rep_empno.Value
                    End If

                    ' Property change events stay off while lines are added and are resumed before
                    ' the totals are calculated.
                    ln.SuspendPropertyChangeEvent()
                    For Each ldetail In payload.items
                        progressor.StepZero(String.Format("Processing Order CustRef {0} - Item:{1} {2}/{3}", remoteOrderNo, ldetail.itemcode, ln.Details.Count, payload.items.Count))
                        Dim st = melredor.Stock.Stmaster.findByStCode(ddx, ldetail.itemcode)
                        ' An unknown item code is reported and its line is skipped; the order is
                        ' still saved with the remaining lines.
                        If st Is Nothing Then
                            ln.loadCustomer()
                            Notices.Add(String.Format("Unknown itemcode {0} on customer {2} order ref{1}", ldetail.itemcode, ln.customer_orderno, ln.Customer.dbcode))
                            Continue For
                        End If
                        Dim lnDetail = ln.addLine(ddx, st.stockno, st.main_unitno)
                        lnDetail.quantity = ldetail.quantity
                    Next
                    ln.ResumePropertyChangeEvent()

                    progressor.StepZero(String.Format("Saving Order CustRef {0}", remoteOrderNo))
                    ' Totals are calculated before saving, and the header is saved before its
                    ' details.
                    ln.Calc()
                    ddx.Save(ln)
                    ln.Details.Save(ddx)

                    ' The mapping is stored inside the same save as the order, so ByRemoteID skips
                    ' this order on the next run only if the order itself was saved.
                    lookup.SetMap(ddx, remoteID, ln.salesorderno) 'remote to local

                    ddx.EndSave()

                Catch EX_Inner As Exception
                    ' On failure the order and its mapping are rolled back and only the message is
                    ' kept as a notice, so the order is fetched again on the next run.
                    ddx.RollbackTransaction()
                    Notices.Add(EX_Inner.Message)
                End Try


            End If
            If CancellationRequested Then Exit Sub
        Next
        progressor.EndLevel()

    End Sub
End Class
End Namespace
