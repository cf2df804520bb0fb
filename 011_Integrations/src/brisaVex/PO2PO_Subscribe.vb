' Pulls remote orders for every supplier that has brisavex_enable set and turns each unmapped one
' into a local purchase order. For each supplier, a client is authenticated with that supplier's
' key and the order index is fetched as XML. Each order entry's text is checked against the
' subscribe lookup, and only entries with no mapping have their detail fetched and deserialized
' into a PurchaseOrderPayload. Each order is built and saved in its own save scope. The remote ID
' is mapped to the new order number only after the order and its lines are saved, so an order
' whose save fails stays unmapped.
Imports Integrations.brisaVex
Imports ServiceStack.Text

Namespace brisaVex
    ''' <summary>
    ''' For each supplier with brisavex_enable set, reads the remote order list and creates one local
    ''' purchase order for every remote order whose ID is not already mapped.
    ''' </summary>
    Public Class PO2PO_Subscribe
        Inherits melredor.MaintenanceBase

        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "PO2PO Subscribe"
            End Get
        End Property

        Public Overrides Sub Run(ddx As melredor.MelreDorContext)

            Dim entitytype As melredor.App.Core_Brisavex_Entitytype = melredor.App.Core_Brisavex_Entitytype.PurchaseOrder(ddx)

            Dim q As New melredor.MelreDorQuery(Of melredor.Supplier.Crmaster)(ddx)
            q.AddWhere("brisavex_enable", True)
            q.Run()
            Dim pw As New Progressor(Me)
            pw.Add(q.List.Count)
            For Each supplier In q.List

                Dim rest As New brisaVexClient()
                rest.setAuth(supplier.brisavex_apikey, supplier.brisavex_apikey)

                pw.StepOne("Get Orders")

                Dim lu As New melredor.App.Core_Brisavex_SubscribeLookup
                lu.Run(ddx, entitytype, 0, 0)

                Dim data As String = rest.WebGetNoCache(rest.BuildURL("po2po"))
                Dim d = XElement.Parse(data)
                pw.BeginLevel()
                pw.Add(d.Elements("order").Count())

                For Each p2p In d.Elements("order") ' LINQ to XML - fun fun fun
                    pw.StepOne()
                    Dim remoteID As String = p2p.Value
                    ' The entry text is expected to be two parts joined by a hyphen: for
                    ' "1042-A77", p(0) is "1042" and p(1) is "A77". Text without a hyphen makes
                    ' p(1) throw an index error, and a non-numeric first part makes CInt throw.
                    Dim p() = p2p.Value.Split("-")

                    Dim href As String = p2p.Attribute("href").Value
                    Dim headofficeno As Integer = CInt(p(0))  ' We assume this is the the Head Office` orderno 
                    Dim custref As String = p(1) ' This is the root system Orderno of the remote system`


                    ' An existing mapping means this remote order was already imported, so it is
                    ' skipped without another request; cancellation is also checked here so a long
                    ' run of already-imported orders can still be stopped.
                    If (lu.ByRemoteID(ddx, remoteID) IsNot Nothing) Then
                        If CancellationRequested Then Return
                        Continue For
                    End If

                    pw.StepZero($"Get Order CustRef {custref}")

                    data = rest.WebGetNoCache(rest.BuildURL("po2po", href))
                    pw.StepZero($"Processing Order CustRef {custref}")


                    Dim masterPayload As PurchaseOrderPayload = XmlSerializer.DeserializeFromString(Of PurchaseOrderPayload)(data)
                    ' From here custref holds the payload's orderno rather than the second part of
                    ' the entry text, so the note and the progress messages show that number.
                    custref = masterPayload.orderno ' Use the Head office order no as our custref

                    ddx.BeginSave()
                    Try

                        ' Create a new purchase Order
                        Dim po As New melredor.Stock.St_Order()
                        po.Init(ddx)
                        ' The subscribing supplier is set first as a fallback and is replaced only
                        ' when the payload's suppliercode matches a local supplier.
                        po.setSupplier(supplier)

                        Dim s = melredor.Supplier.Crmaster.forSupplierCode(ddx, masterPayload.suppliercode, False)
                        If (s IsNot Nothing) Then
                            po.setSupplier(s)
                        End If


                        Dim note As New List(Of String)
                        If Not String.IsNullOrEmpty(masterPayload.note) Then
                            note.AddRange(masterPayload.note.Split(vbLf))
                        End If
                        ' Remote note lines split on LF are joined back with CRLF, and the
                        ' supplier order number is appended last; a two-line note with orderno 500
                        ' becomes three CRLF-separated lines ending "Supplier Purchase Orderno
                        ' 500".
                        note.Add($"Supplier Purchase Orderno {custref}")
                        po.note = String.Join(vbCrLf, note.ToArray())

                        ' Property change events are suspended while lines are added and
                        ' quantities set; totals are then computed once by po.Calc after
                        ' ResumePropertyChangeEvent.
                        po.SuspendPropertyChangeEvent()


                        For Each Item As PurchaseOrderPayload.Item In masterPayload.items

                            pw.StepZero($"Processing Order CustRef {custref} - Item:{Item.itemcode} {po.Details.Count}/{masterPayload.items.Count}")
                            Dim master As melredor.Stock.Stmaster = melredor.Stock.Stmaster.findByStCode(ddx, Item.itemcode)
                            ' An unknown item code is skipped with a notice instead of failing the
                            ' order, so the order is still saved and mapped with the remaining
                            ' lines, even if none remain.
                            If (master Is Nothing) Then
                                Notices.Add($"Unknown itemcode '{Item.itemcode}' Head Office PO #{custref}")
                                Continue For
                            End If
                            Dim line = po.addLine(master.stockno, master.main_unitno)
                            line.quantity = Item.quantity

                        Next

                        po.ResumePropertyChangeEvent()

                        pw.StepZero($"Saving Order CustRef {custref}")

                        po.Calc()
                        po.is_ordered = True
                        ' The header is saved before its Details, and SetMap runs last inside the
                        ' same save scope.
                        ddx.Save(po)
                        po.Details.Save(ddx)
                        lu.SetMap(ddx, remoteID, po.orderno)
                        ddx.EndSave()

                    Catch ex As Exception
                        ' Any failure rolls back the whole order, including its mapping, and is
                        ' rethrown, which ends the run for all remaining orders and suppliers.
                        ddx.RollbackTransaction()
                        Throw
                    End Try

                    If CancellationRequested Then Return

                Next
                pw.EndLevel()

            Next
        End Sub
    End Class
End Namespace
