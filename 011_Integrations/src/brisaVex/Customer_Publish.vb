' Pushes customer records flagged for brisaVex to the remote service and deletes remote customers
' that no longer match. The remote customer list is fetched once. Each remote entry is rebuilt
' into the same XML shape the local side builds and stored by customer number, so a plain string
' comparison decides whether a POST is needed. Each local customer that is processed is removed
' from that dictionary. This leaves only remote customers with no processed local counterpart, and
' the final loop deletes them. Nothing runs when the brisavex.publish.apikey setting is empty.
Imports System.ServiceModel
Imports System.Xml.Linq
Imports melredor.App
Imports melredor.DD

Namespace brisaVex
Public Class Customer_Publish
    Inherits melredor.MaintenanceBase
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Customer"
        End Get
    End Property
    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        Dim apikey = ddx.Config.getConfigStr("brisavex.publish.apikey")
        If String.IsNullOrEmpty(apikey) Then Return


        ' Element names are created in the empty namespace so the rebuilt remote copies and the
        ' local copies serialize the same way and their strings can be compared.
        Dim ns As XNamespace = XNamespace.Get("")
        Dim xmlName As XName = ns.GetName("customer")
        Dim apikeyName As XName = ns.GetName("apikey")
        Dim nameName As XName = ns.GetName("name")
        Dim pricelistName As XName = ns.GetName("pricelist")
        Dim pricelevelName As XName = ns.GetName("pricelevel")
        Dim pricing_typeName As XName = ns.GetName("pricing_type")

        Dim client As New brisaVexClient
        client.setAuth(apikey, apikey)
        Dim progressor As New Progressor(Me)
        progressor.Add(5)
        Dim etype = melredor.App.Core_Brisavex_Entitytype.Order(ddx)

        progressor.StepOne("Getting Customers...")

        Dim qu As New melredor.MelreDorQuery(Of melredor.Customer.Dbmaster)(ddx)
        qu.AddWhere("brisavex_enable", True)
        qu.Run()

        progressor.StepOne("Getting Customers On Web...")
        Dim xmlstr = client.WebGetNoCache(client.BuildURL({"customer"}))
        Dim rootXml = XElement.Parse(xmlstr)
        Dim dic As New Dictionary(Of Int32, String)

        For Each customerXMl In rootXml.Elements("customer")
            ' A remote customer without a pricing_type element is treated as PriceLevel, so the
            ' rebuilt string carries that element in either case.
            Dim pricing_type = melredor.Customer.CustomerPricingTypes.PriceLevel
            If customerXMl.Element("pricing_type") IsNot Nothing Then
                pricing_type = customerXMl.Element("pricing_type").Value
            End If
            Dim root = New XElement(xmlName)
            ' Element returns Nothing when a child is missing, so reading Value throws for a
            ' remote customer that lacks apikey, name, pricelist or pricelevel, and the run ends.
            root.Add(New XElement(apikeyName, customerXMl.Element("apikey").Value))
            root.Add(New XElement(nameName, customerXMl.Element("name").Value))
            root.Add(New XElement(pricelistName, customerXMl.Element("pricelist").Value))
            root.Add(New XElement(pricelevelName, customerXMl.Element("pricelevel").Value))
            root.Add(New XElement(pricing_typeName, pricing_type))
            ' The key is converted from the element text to Int32, and the indexer assignment
            ' overwrites, so a repeated remote customerno keeps only its last entry.
            dic(customerXMl.Element("customerno").Value) = root.ToString
        Next

        progressor.StepOne("Sync...")
        progressor.BeginLevel(Nothing)
        progressor.Add(qu.List.Count)
        For Each ln In qu.List
            ' Customers with no brisaVex key are skipped without being removed from the
            ' dictionary, so any remote copy of such a customer is deleted in the last loop.
            If String.IsNullOrEmpty(ln.brisavex_apikey) Then
                'do nothing
            Else
                Dim root = New XElement(xmlName)
                root.Add(New XElement(apikeyName, ln.brisavex_apikey))
                ' The remote name is dbcode and name joined by a colon, e.g. dbcode C042 and name
                ' Acme give C042:Acme.
                root.Add(New XElement(nameName, String.Format("{0}:{1}", ln.dbcode, ln.name)))
                root.Add(New XElement(pricelistName, ln.brisavex_pricelist))
                root.Add(New XElement(pricelevelName, ln.pricelevel))
                root.Add(New XElement(pricing_typeName, ln.pricing_type))

                Dim doUpdate As Boolean
                Dim rootCheck = root
                ' An update is sent when the remote customer is missing or when any element text
                ' differs; identical strings mean nothing changed.
                If dic.ContainsKey(ln.custno) Then
                    If dic(ln.custno) = rootCheck.ToString Then
                        doUpdate = False
                    Else
                        doUpdate = True
                    End If
                Else
                    doUpdate = True
                End If

                If doUpdate Then
                    Try
                        client.WebPost(client.BuildURL("customer", ln.custno), rootCheck.ToString)
                    Catch ex As Exception
                        Exceptions.Add(ex)
                    End Try
                End If

                ' The entry is removed even when the POST failed, so a failed update never leads
                ' to a delete in the next loop.
                dic.Remove(ln.custno)
                progressor.StepOne("")
            End If
        Next
        progressor.EndLevel()

        progressor.StepOne("Removing Unneeded Customers...")
        progressor.BeginLevel(Nothing)
        progressor.Add(dic.Keys.Count)
        ' Whatever remains exists remotely but matched no processed local customer; a failed
        ' delete is recorded as a notice and an exception, and the loop continues.
        For Each custno In dic.Keys
            Try
                client.WebDelete(client.BuildURL("customer", custno))
            Catch ex As Exception
                Notices.Add(String.Format("Could Not Remove Customer {0}", custno))
                Exceptions.Add(ex)
            End Try
            progressor.StepOne("")
        Next
        progressor.EndLevel()

    End Sub
End Class
End Namespace
