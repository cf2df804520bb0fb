' Imports remote price contracts for every supplier that has brisavex_enable set and keeps local
' contracts in step with them. For each supplier it uses two subscribe mappings: one from remote
' contract numbers to local contracts and one from remote stock numbers to local stock items. Each
' contract in the remote index is fetched in full and either created or updated. Its lines are set
' from the payload, and local lines that are not in the payload are removed, all in one save scope
' per contract. A new contract is mapped only after it is saved, and an error rolls back that
' contract and rethrows.
Imports Integrations.brisaVex
Imports ServiceStack.Text

Namespace brisaVex
''' <summary>
''' For each brisaVex-enabled supplier, pulls every remote price contract. It creates or updates the
''' matching local contract and maps the remote contract number to the local one.
''' </summary>
Public Class PriceContract_Subscribe
    Inherits melredor.MaintenanceBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "PriceContract Subscribe"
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

            Dim relateditem = melredor.App.Core_Brisavex_Subscribe.forEntity(ddx, melredor.App.Core_Brisavex_Entitytype.BrisaVexPricelistItem(ddx), supplier.creditorno)

            Dim rest As New brisaVexClient()
            rest.setAuth(supplier.brisavex_apikey, supplier.brisavex_apikey)

            pw.StepOne("Get Price Contracts")

            Dim lu = melredor.App.Core_Brisavex_Subscribe.forEntity(ddx, entitytype, supplier.creditorno)
            lu.CleanupLocalDeleted(Of melredor.Customer.Db_Price_Contract)(ddx)

            Dim data As String = rest.WebGetNoCache(rest.BuildURL("pricecontract"))
            Dim d = XElement.Parse(data)
            pw.BeginLevel()

            Dim itms = d.Elements("pricecontract")

            pw.Add(itms.Count())
            For Each p2p In itms ' LINQ to XML - fun fun fun

                pw.StepOne()


                Dim pricecontractno = Integer.Parse(p2p.Attribute("pricecontractno").Value)
                pw.StepZero($"Get {pricecontractno}")
                data = rest.WebGetNoCache(rest.BuildURL("pricecontract", pricecontractno))
                pw.StepZero($"Processing {pricecontractno}")

                Dim payload As PriceContract_Payload = XmlSerializer.DeserializeFromString(Of PriceContract_Payload)(data)

                ' The number inside the payload, not the index attribute, is the key used both for
                ' the lookup and for any new mapping.
                pricecontractno = payload.pricecontractno

                ddx.BeginSave()
                Try

                    Dim iss = lu.ByRemoteID(ddx, pricecontractno)
                    Dim pc As melredor.Customer.Db_Price_Contract
                    ' No mapping means a new contract; a mapped one is loaded with its existing
                    ' lines so they can be updated and pruned below.
                    If iss Is Nothing Then
                        pc = New melredor.Customer.Db_Price_Contract()
                        pc.Init(ddx)
                    Else
                        pc = ddx.Load(Of melredor.Customer.Db_Price_Contract)(iss.local_id)
                        pc.Details.Load()
                    End If

                    pc.name = payload.name
                    Dim itemids As New List(Of Integer)
                    Dim itemno As Integer = 0

                    For Each Item As PriceContract_Payload.Item In payload.items

                        itemno += 1
                        pw.StepZero($"Processing Price Contract {payload.name} - Item:{Item.code} {itemno}/{payload.items.Count}")

                        Dim master As melredor.Stock.Stmaster = Nothing
                        ' Resolution order is the stock-item mapping for the remote stockno first,
                        ' then the item code; only when both fail is the item skipped with a
                        ' notice.
                        Dim mapping = relateditem.ByRemoteID(ddx, Item.stockno)
                        If (mapping IsNot Nothing) Then

                            master = ddx.Load(Of melredor.Stock.Stmaster)(mapping.local_id)

                        End If

                        If (master Is Nothing) Then

                            master = melredor.Stock.Stmaster.findByStCode(ddx, Item.code)
                            If (master Is Nothing) Then
                                Notices.Add($"Unknown itemcode '{Item.code}' Price Contract #{payload.name}")
                                Continue For
                            End If

                        End If

                        ' The line returned by pc.AddItem gets the payload's three price fields.
                        Dim line = pc.AddItem(ddx, master)

                        line.unitprice_exc = Item.unitprice_exc
                        line.unitprice_inc = Item.unitprice_inc
                        line.discount_perc = Item.discount_perc

                        ' itemids collects the local stockno of every resolved item, and details
                        ' whose stockno is missing from it are deleted below.
                        itemids.Add(master.stockno)

                    Next
                    ' For example, if the payload items resolve to stocknos 10 and 20 while the
                    ' contract holds lines for 10, 20 and 30, only the line for 30 is removed.
                    ' Deletion goes through a separate list so pc.Details is not changed while it
                    ' is being enumerated.
                    Dim mustDelete As New List(Of melredor.Customer.Db_Price_Contract_Detail)
                    For Each d0 In pc.Details
                        If Not itemids.Contains(d0.stockno) Then
                            mustDelete.Add(d0)
                        End If
                    Next

                    For Each d0 In mustDelete

                        pc.Details.DeleteItem(ddx, d0)
                    Next


                    pw.StepZero($"Saving Price Contract {pc.name}")

                    ddx.Save(pc)
                    pc.Details.Save(ddx)

                    ' An existing mapping is kept as it is, so SetMap is called only for a
                    ' contract created in this pass, and only after it has been saved.
                    If (iss Is Nothing) Then
                        lu.SetMap(ddx, pricecontractno, pc.pricecontractno)
                    End If

                    ddx.EndSave()

                Catch ex As Exception
                    ' A failed contract is rolled back on its own and the exception is rethrown,
                    ' stopping the remaining contracts and suppliers, while contracts finished
                    ' earlier stay saved.
                    ddx.RollbackTransaction()
                    Throw
                End Try

                ' This leaves this supplier's contract loop. The supplier loop then stops as
                ' well.
                If CancellationRequested Then Exit For


            Next
            pw.EndLevel()
            If CancellationRequested Then Exit For

        Next
    End Sub
End Class
End Namespace
