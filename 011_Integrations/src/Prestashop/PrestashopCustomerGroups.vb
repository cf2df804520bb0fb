' Pushes local web customer groups to the PrestaShop groups web service and keeps a link table
' between local group numbers and remote group ids. Setup loads the stored links into Mapping, and
' Run relies on them. Run first prunes links with RemoveNotExistOnWeb, then downloads every remote
' group and indexes it by lower-cased name. Each local group gets a new XML body, and its remote
' id comes from the stored link or else from a name match that is saved as a new link. The body
' then goes to AddUpdateXML; Cleanup does nothing.
Imports melredor

Namespace Prestashop

    Public Class PrestashopCustomerGroups
        Inherits WSItemBase
        ''' <summary>
        ''' Links local webgroupno values to remote group ids for the current site number.
        ''' </summary>
        Public Mapping As App.Core_Prestashop_LinkMapper(Of Customer.Db_Webgroup)
        Public Sub New(main As Prestashop)
            MyBase.New(main)
            Title = "Customer Group"
            Mapping = New App.Core_Prestashop_LinkMapper(Of Customer.Db_Webgroup)("db_webgroup", "groups", ImporterMain.siteno)
        End Sub
        Public Overrides Sub Setup(ddx As MelreDorContext)
            Mapping.retrieve(ddx)
        End Sub
        Public Overrides Sub Run(ddx As MelreDorContext)
            RaiseItemProgress(100, 1, "Get List")
            Dim webgrouplist As MelreDorQuery(Of Customer.Db_Webgroup) = New MelreDorQuery(Of Customer.Db_Webgroup)(ddx)
            webgrouplist.AddOrderBy("name asc")
            webgrouplist.Run()

            Dim groupsdoc As XElement, groupel As XElement
            Dim itemid As String
            Dim remotelist As New Dictionary(Of String, Integer)

            Dim xmlns As XNamespace = ""
            Dim xmlns_xlink As XName = XNamespace.Get("http://www.w3.org/2000/xmlns/").GetName("xlink")


            RemoveNotExistOnWeb(Mapping, ddx, "group", "groups")

            RaiseItemProgress(100, 1, "Lookup Existing")
            groupsdoc = ImporterMain.WebGet(ImporterMain.buildAPIUrl("/groups?display=full"), 0, 5)
            For Each groupel In groupsdoc.Element("groups").Elements("group")
                Dim nameel As XElement = groupel.Element("name")
                ' Prefers the name in language id 1, falls back to the first language entry, and
                ' uses the element's whole text only when it has no language children.
                Dim langel As XElement = nameel.Elements("language").FirstOrDefault(Function(l) CStr(l.Attribute("id")) = "1")
                If langel Is Nothing Then langel = nameel.Elements("language").FirstOrDefault()
                itemid = If(langel IsNot Nothing, langel.Value, nameel.Value)
                itemid = itemid.ToLowerInvariant
                ' Matching is case-insensitive, so if two remote groups share a lower-cased name,
                ' the later one in the response wins. Integer.Parse throws on a non-numeric id.
                remotelist(itemid) = Integer.Parse(groupel.Element("id").Value)
            Next

            Dim siteno As String
            Dim itemname As String

            Dim webgroupdoc As XDocument
            For Each item In webgrouplist.List
                siteno = Nothing


                webgroupdoc = New XDocument(New XDeclaration("1.0", "UTF-8", Nothing),
                New XElement(xmlns + "prestashop", New XAttribute(xmlns_xlink, "http://www.w3.org/1999/xlink"),
                     New XElement(xmlns + "group",
                                  New XElement(xmlns + "reduction", New XCData("0.00")),
                                  New XElement(xmlns + "price_display_method", New XCData("0")),
                                  New XElement(xmlns + "show_prices", New XCData("1")),
                                  New XElement(xmlns + "date_upd", date2string(Date.Today)),
                                  New XElement(xmlns + "name", New XElement(xmlns + "language",
                                                                            New XAttribute(xmlns + "id", "1"),
                                                                            string2name(item.name, 127))))))


                If Mapping.ContainsKey(item.webgroupno) Then
                    siteno = Mapping(item.webgroupno)
                Else
                    ' Applies the same 127-character truncation as the XML body before
                    ' lower-casing, so a long local name still matches the remote name it was sent
                    ' under. A match is stored so later runs find it through Mapping directly.
                    itemname = string2name(item.name, 127).ToLowerInvariant
                    If remotelist.ContainsKey(itemname) Then
                        siteno = remotelist(itemname)
                        Mapping.setMap(ddx, item.webgroupno, siteno, Nothing)
                    End If
                End If


                ' siteno is still Nothing here when neither a stored link nor a name match was
                ' found.
                AddUpdateXML(Mapping, ddx, siteno, item.webgroupno, webgroupdoc, "group", "groups", False)

            Next
        End Sub

        Public Overrides Sub Cleanup(ddx As MelreDorContext)

        End Sub


    End Class





End Namespace
