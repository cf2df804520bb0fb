' Exports distinct stock brand names as PrestaShop manufacturers and links each normalized brand
' key to a remote manufacturer id. Setup loads the stored links. Run reads active web brands from
' STMASTER and merges spellings that differ only by case or surrounding spaces. For each brand it
' finds the remote id from the link table or, on a miss, from a remote name list fetched once,
' then sends the XML through AddUpdateXML. Cleanup later calls DeleteNotExportedOnPrestashop with
' the same mapping.
#Region " Imports "


Imports melredor
Imports AppCore
Imports System.Collections.Concurrent

#End Region

Namespace Prestashop



    ''' <summary>
    ''' Manufacturer or supplier 
    ''' </summary>
    ''' <remarks>This item exports stock brand names</remarks>
    Public Class PrestashopManufacturer
        Inherits WSItemBase

        Public Mapping As App.Core_Prestashop_LinkMapper
        ''' <summary>
        ''' Maps each remote manufacturer name to its id. It stays Nothing until GetRemoteIfNeeded
        ''' first fills it, so the remote list is downloaded at most once per instance.
        ''' </summary>
        Private RemoteNames As Dictionary(Of String, String) = Nothing
        Sub New(main As Prestashop)
            MyBase.New(main)
            Me.Title = "Manufacturer"
            Mapping = New App.Core_Prestashop_LinkMapper("stock.brand_name", "manufacturer", ImporterMain.siteno)
        End Sub
        Public Overrides Sub Setup(ddx As MelreDorContext)
            Mapping.retrieve(ddx)

        End Sub

        ''' <summary>
        ''' Turns a brand into its mapping key, so " Acme " and "ACME" both become "acme". Nothing
        ''' passes through unchanged.
        ''' </summary>
        Public Shared Function GetBrandID(name As String) As String
            If name Is Nothing Then Return Nothing
            Return name.Trim.ToLowerInvariant()
        End Function

        Private Sub GetRemoteIfNeeded()
            If RemoteNames IsNot Nothing Then Return
            RemoteNames = New Dictionary(Of String, String)
            Dim url = ImporterMain.buildAPIUrl("/manufacturers?display=[id,name]")
            Dim RemoteDoc = ImporterMain.WebGet(url, 0, 5)
            For Each item In RemoteDoc.Descendants("manufacturer")
                Dim id As String = item.Element("id")
                Dim nname As String = item.Element("name")
                ' Keys are the remote names exactly as returned, not lower-cased, so the lookup in
                ' Run is case-sensitive. A repeated name keeps the last id.
                RemoteNames(nname) = id
            Next
        End Sub


        Public Overrides Sub Run(ddx As MelreDorContext)
            Dim xmlns As XNamespace = ""
            Dim xmlns_xlink As XName = XNamespace.Get("http://www.w3.org/2000/xmlns/").GetName("xlink")
            Dim list = ddx.getSQLScalarValues(Of String)("select distinct BRAND_NAME from STMASTER where BRAND_NAME is not null AND is_web=1 AND isactive=1", Nothing)
            Dim brands As New Dictionary(Of String, String)
            For Each item In list
                ' Deduplicates by key. When several spellings share a key, the one the query
                ' returns last is the one exported.
                brands(GetBrandID(item)) = item
            Next
            list = brands.Values.ToList

            For Each itemx In list
                RaiseItemProgress(list.Count, list.IndexOf(itemx), String.Format("Item:{0}", itemx))
                If String.IsNullOrWhiteSpace(itemx) Then Continue For
                Dim itemid = GetBrandID(itemx)
                Dim itemname = string2name(itemx, 127)

                Dim siteno As String = Nothing

                If Mapping.ContainsKey(itemid) Then
                    siteno = Mapping(itemid)
                Else
                    GetRemoteIfNeeded()
                    If RemoteNames.ContainsKey(itemname) Then
                        siteno = RemoteNames(itemname)
                        Mapping.setMap(ddx, itemid, siteno, Nothing)
                    End If
                End If

                Dim bname = itemx

                Dim xmldoc = New XDocument(New XDeclaration("1.0", "UTF-8", Nothing),
                New XElement(xmlns + "prestashop", New XAttribute(xmlns_xlink, "http://www.w3.org/1999/xlink"),
                     New XElement(xmlns + "manufacturer",
                                     New XElement(xmlns + "active", "1"),
                                     New XElement(xmlns + "name", string2name(bname, 127)))))
                AddUpdateXML(Mapping, ddx, siteno, itemid, xmldoc, "manufacturer", "manufacturers", False)

                ' Cancellation is checked only after an item has been sent, so the current item
                ' always completes.
                If ImporterMain.cts.IsCancellationRequested Then Return
            Next
        End Sub

        Public Overrides Sub Cleanup(ddx As MelreDorContext)
            DeleteNotExportedOnPrestashop(Mapping, ddx, "manufacturer", "manufacturers")
        End Sub

    End Class


End Namespace
