' Pushes stock attributes and their values to a Prestashop shop as product_option and
' product_option_value records. Each class loads a mapping from local numbers to shop ids, checks
' it against the shop, and queries only the attributes or values used by combinations of items
' matching ImporterMain.SQLItemsWhere. It then builds an XML document per row and hands it to
' AddUpdateXML. PrestashopAttributeValue reads the attribute class's Mapping for parent group ids,
' so values whose attribute has no mapped id are dropped. In every mode except FastUpdate, it also
' syncs colour swatch images through the si/attributeimage endpoint, comparing SHA1 hashes.
Imports System.IO
Imports AppCore
Imports AppCore.Utils
Imports melredor
Imports melredor.App
Imports melredor.Stock
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Linq
Imports System.Drawing

Namespace Prestashop
    Public Class PrestashopAttribute
        Inherits WSItemBase


        ''' <summary>
        ''' Links Stock_Attribute numbers to shop product_option ids for ImporterMain.siteno;
        ''' PrestashopAttributeValue reads it to find group ids.
        ''' </summary>
        Public Mapping As Core_Prestashop_LinkMapper(Of Stock_Attribute)

        Public Sub New(ByVal main As Prestashop)
            MyBase.New(main)
            Title = "Attributes"
            Mapping = New Core_Prestashop_LinkMapper(Of Stock_Attribute)("Stock_Attribute", "product_option", ImporterMain.siteno)
        End Sub

        Public Overrides Sub Setup(ByVal ddx As MelreDorContext)
            Mapping.retrieve(ddx)
        End Sub

        Public Overrides Sub Run(ByVal ddx As MelreDorContext)

            RaiseItemProgress(0, 0, "Retrieving Prestashop Mapping...")
            ' Reloaded here even though Setup also retrieves it, so Run works from a fresh
            ' mapping.
            Mapping.retrieve(ddx)

            RaiseItemProgress(0, 0, "Retrieving List...")

            Dim attrL = New MelreDorQuery(Of Stock_Attribute)(ddx)
            ' The subquery text ends at WHERE, so SQLItemsWhere must be a bare SQL condition; the
            ' closing parenthesis ends the IN list.
            attrL.AddCustomWhere("stock_attribute_no in (" & <s>
select distinct stock_attribute_no from STOCK_COMBINATION_ATTRIBUTE
left join STOCK_COMBINATION on (STOCK_COMBINATION_ATTRIBUTE.STOCKCOMBINATIONNO = STOCK_COMBINATION.STOCKCOMBINATIONNO)
left join stmaster on (STOCK_COMBINATION.MASTERSTOCKNO = stmaster.STOCKNO)
WHERE </s>.Value & ImporterMain.SQLItemsWhere & ")")
            attrL.Run()

            Dim lX As MelreDorBindingList(Of Stock_Attribute) = attrL.List


            ' Checks the mapping against the shop's product_options before any attribute is sent.
            RemoveNotExistOnWeb(Mapping, ddx, "product_option", "product_options")

            RaiseItemProgress(0, 0, "Processing...")

            For Each it In lX

                ' IndexOf is a linear search, so progress reporting costs grow with the square of
                ' the list size.
                RaiseItemProgress(lX.Count, lX.IndexOf(it), "")

                Dim coAttr_no = it.stock_attribute_no
                ' A null name becomes "nonamne" only in lowercase form, "noname"; this copy is
                ' used just for type detection, while the XML below uses it.name.
                Dim coName = coalesce(it.name, "NONAME").ToLowerInvariant().Trim()

                Dim gtype As String = "select"
                ' For example "Hair Colour" gives "hair colour", which contains "colour", so gtype
                ' becomes "color"; "Size" stays "select".
                If coName.ToLower.Trim.Contains("color") Or coName.ToLower.Trim.Contains("colour") Then gtype = "color"

                ' Zero means no position is set; the item takes its 1-based list position, e.g.
                ' the third row gets 3, and is saved so later runs reuse it.
                If it.orderer = 0 Then
                    it.orderer = lX.IndexOf(it) + 1
                    ddx.Save(it)
                End If

                ' The same 64-character name from string2name fills both name and public_name, in
                ' language id 1 only.
                Dim xAtr = <?xml version="1.0" encoding="UTF-8"?>
                           <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                               <product_option>
                                   <group_type><%= gtype %></group_type>
                                   <name><language id="1"><%= string2name(it.name, 64) %></language></name>
                                   <public_name><language id="1"><%= string2name(it.name, 64) %></language></public_name>
                                   <position><%= it.orderer %></position>
                               </product_option>
                           </prestashop>


                Dim xx As XDocument = xAtr

                Dim psID As String = Nothing
                ' Nothing is passed when the attribute has no mapped shop id yet.
                If Mapping.ContainsKey(coAttr_no) Then psID = Mapping(coAttr_no)

                AddUpdateXML(Mapping, ddx, psID, coAttr_no, xx, "product_option", "product_options", False)

                ' Checked after each item, so the current item is always finished before stopping.
                If ImporterMain.cts.IsCancellationRequested Then Exit Sub
            Next

        End Sub

        Public Overrides Sub Cleanup(ByVal ddx As MelreDorContext)
            DeleteNotExportedOnPrestashop(Mapping, ddx, "product_option", "product_options")
        End Sub
    End Class
    Public Class PrestashopAttributeValue
        Inherits WSItemBase

        Sub New(main As Prestashop)
            MyBase.New(main)
            Title = "Attribute Values"
        End Sub


        ''' <summary>
        ''' Maps Stock_Attribute_Value numbers to shop product_option_value ids for the same site.
        ''' </summary>
        Public Mapping As New Core_Prestashop_LinkMapper(Of Stock_Attribute_Value)("Stock_Attribute_Value", "product_option_value", ImporterMain.siteno)

        Public Overrides Sub Setup(ByVal ddx As MelreDorContext)
            Mapping.retrieve(ddx)
        End Sub

        Public Overrides Sub Run(ByVal ddx As MelreDorContext)

            Dim apath As String = "product_option_values"
            Dim apath2 As String = "product_option_value"

            RaiseItemProgress(0, 0, "Retrieving Prestashop Mapping...")
            Mapping.retrieve(ddx)


            ''check removals
            RemoveNotExistOnWeb(Mapping, ddx, "product_option_value", "product_option_values")


            ' Parent group ids come from the attribute item's mapping, resolved through
            ' ImporterMain.
            Dim attrMap = ImporterMain.Resolve(Of PrestashopAttribute).Mapping


            Dim coL = New MelreDorQuery(Of Stock_Attribute_Value)(ddx)
            coL._advanced_mode = True


            RaiseItemProgress(0, 0, "Retrieving List...")
            ' Template replaces @stmasterwhere with the item filter; the inner joins keep only
            ' values that a matching item's combination actually uses.
            coL.AddCustomWhere(Template(" STOCK_ATTRIBUTE_VALUE_NO IN " & <s>
(
select distinct SAV.STOCK_ATTRIBUTE_VALUE_NO 
from 
stmaster
inner join STOCK_COMBINATION on (STOCK_COMBINATION.MASTERSTOCKNO = stmaster.STOCKNO) 
inner join STOCK_COMBINATION_ATTRIBUTE on (STOCK_COMBINATION_ATTRIBUTE.STOCKCOMBINATIONNO = STOCK_COMBINATION.STOCKCOMBINATIONNO)
inner join stock_attribute_value as SAV on (STOCK_COMBINATION_ATTRIBUTE.STOCK_ATTRIBUTE_VALUE_NO = SAV.STOCK_ATTRIBUTE_VALUE_NO)
WHERE @stmasterwhere
)
 </s>.Value, New With {.stmasterwhere = ImporterMain.SQLItemsWhere}))

            coL.Run()

            Dim lX As MelreDorBindingList(Of Stock_Attribute_Value) = coL.List


            ' Values with an empty atr_value are removed before syncing, so they get no shop
            ' record.
            For Each it In lX.asList


                If String.IsNullOrEmpty(it.atr_value) Then
                    lX.Remove(it)
                End If

            Next

            Dim doimgs As Boolean = False

            Dim imgmap As New Dictionary(Of String, String)

            ' In FastUpdate mode doimgs stays False, and all image upload and delete steps are
            ' skipped.
            If Not ImporterMain.SyncMode = PrestashopSyncModes.FastUpdate Then

                RaiseItemProgress(0, 0, "Get Colour Swatch Image List...")
                Try
                    ' Builds shop attribute id to image SHA1; empty hashes are left out, so those
                    ' ids count as having no image. Any failure disables image sync for this run
                    ' instead of aborting it.
                    Dim imageList = ImporterMain.WebGet(ImporterMain.buildAPIUrl("si/attributeimage"), 0, 5)
                    For Each xa In imageList.Descendants("attribute")
                        Dim aId = xa.Element("id_attribute").Value
                        Dim aSha1 = xa.Element("imgsha1").Value
                        If Not String.IsNullOrEmpty(aSha1) Then
                            imgmap(aId) = aSha1
                        End If
                    Next
                    doimgs = True
                Catch ex As Exception
                    doimgs = False
                End Try

            End If

            ' The temp folder is emptied each run; deletion is tried up to six times with a 1 ms
            ' pause after an IOException, and it is only created if it no longer exists.
            Dim TempDir As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\si-prestashop"

            RaiseItemProgress(0, 0, "Creating Temp Directory...")
            If Directory.Exists(TempDir) Then
                For i = 0 To 5
                    Try

                        Directory.Delete(TempDir, True)
                        Exit For
                    Catch IoEx As IOException
                        Threading.Thread.Sleep(1)
                    End Try
                Next

            End If
            If Not Directory.Exists(TempDir) Then Directory.CreateDirectory(TempDir)


            RaiseItemProgress(0, 0, "Processing...")
            ' A 1-based counter for progress, used instead of IndexOf.
            Dim coId As Integer = 0

            ' Brackets the saves made in the loop (orderer updates and mapping deletes); the loop
            ' ends with Exit For so EndSave is still reached on cancel.
            ddx.BeginSave(False, False, Nothing, Nothing)
            For Each it In lX

                Dim coAttrValu_no = it.stock_attribute_value_no
                Dim coAttrName = it.atr_value

                coId += 1

                RaiseItemProgress(lX.Count, coId, String.Format("{0}", coAttrName))


                ' A value whose attribute group has no shop id loses its own mapping entry and is
                ' skipped.
                If Not attrMap.ContainsKey(it.stock_attribute_no) Then
                    Mapping.Delete(ddx, coAttrValu_no)
                    Continue For
                End If

                Dim wes_attr As Integer = CType(attrMap(it.stock_attribute_no), Int32)

                If it.orderer = 0 Then
                    it.orderer = lX.IndexOf(it) + 1
                    ddx.Save(it)
                End If

                Dim colortxt As String = Nothing

                ' atr_value2 is checked with ColorTranslator.FromHtml, which accepts forms such as
                ' "#FF0000" or "Red"; an unparsable value raises a notice, and the color element
                ' is sent without text.
                If Not it.atr_value2 Is Nothing Then

                    colortxt = it.atr_value2.Trim


                    Try
                        Dim rgb As Color = ColorTranslator.FromHtml(colortxt)
                    Catch ex As Exception
                        ImporterMain.Notices.Enqueue(String.Format("Attribute value '{0}' has invalid color '{1}'", it.atr_value, it.atr_value2))
                        colortxt = Nothing
                    End Try

                End If


                Dim xAtr = <?xml version="1.0" encoding="UTF-8"?>
                           <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                               <product_option_value>
                                   <id_attribute_group><%= wes_attr %></id_attribute_group>
                                   <color><%= colortxt %></color>
                                   <name><language id="1"><%= string2name(it.atr_value, 64) %></language></name>
                                   <position><%= it.orderer %></position>
                               </product_option_value>
                           </prestashop>


                Dim xx As XDocument = xAtr


                Dim psID As String = Nothing
                If Mapping.ContainsKey(coAttrValu_no) Then psID = Mapping(coAttrValu_no)

                ' A Nothing response skips image handling for this value.
                Dim wes As XElement = AddUpdateXML(Mapping, ddx, psID, coAttrValu_no, xx, apath2, apath, False)
                If wes Is Nothing Then Continue For

                ' The id is re-read from the response so newly created values also have an id for
                ' the image endpoint.
                psID = wes.Element(apath2).Element("id")

                ' Upload when the shop has no hash for this id or its hash differs from ImageSHA1;
                ' for example, shop "abc" against local "abd" uploads, and equal hashes skip.
                If doimgs AndAlso Not it.imagebits Is Nothing Then

                    Dim applyImg As Boolean = False
                    If imgmap.ContainsKey(psID) Then
                        If Not imgmap(psID) = it.ImageSHA1 Then
                            applyImg = True
                        End If
                    Else
                        applyImg = True
                    End If


                    If applyImg Then
                        ' The image is written as attribute_<id>.jpg and posted; the temp file is
                        ' removed after a successful post, and delete errors are ignored.
                        Dim wbox As String = Path.Combine(TempDir, String.Format("attribute_{0}.jpg", psID))
                        it.DocImage.Save(wbox)
                        RaiseItemProgress(lX.Count, coId, String.Format("Value:{0} Image Upload", coAttrName))

                        Try
                            wes = ImporterMain.WebPostFile(ImporterMain.buildAPIUrl("si/attributeimage/{0}", psID), wbox)

                            Try
                                File.Delete(wbox)
                            Catch ex8 As Exception

                            End Try

                        Catch ex As Exception
                            ImporterMain.Notices.Enqueue(String.Format("Could not upload attribute image {0} {1}", it.atr_value, ex.Message))
                            ' An upload failure skips the rest of this value, including the
                            ' cancellation check.
                            Continue For
                        End Try

                    End If

                End If

                ' A value with no local image but a shop hash has its shop image deleted; this
                ' call is not wrapped in Try.
                If doimgs AndAlso it.imagebits Is Nothing Then
                    If imgmap.ContainsKey(psID) Then
                        RaiseItemProgress(lX.Count, coId, String.Format("Value:{0} Image Delete", coAttrName))
                        ImporterMain.WebDelete(ImporterMain.buildAPIUrl("si/attributeimage/{0}", psID))
                    End If
                End If


                ' Exit For, not Exit Sub, so EndSave still runs.
                If ImporterMain.cts.IsCancellationRequested Then Exit For

            Next
            ddx.EndSave(False)

        End Sub

        Public Overrides Sub Cleanup(ByVal ddx As MelreDorContext)
            ' Removes shop product_option_values that were not exported, using this mapping.
            DeleteNotExportedOnPrestashop(Mapping, ddx, "product_option_value", "product_option_values")
        End Sub
    End Class
End Namespace
