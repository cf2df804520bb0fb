' Base behaviour shared by the Prestashop web-service sync items: it holds the owning Prestashop
' importer, text and date helpers that shape values for the shop's XML, and routines that
' reconcile the local CORE_PRESTASHOP_LINK mappings with the ids the shop reports. AddUpdateXML is
' the central write path: it posts items that have no shop id, or puts mapped items whose XML hash
' changed. It stores two SHA1 hashes per item through the mapper, one of the XML it sent and one
' of the shop's copy fetched right after the write, so later runs can skip unchanged items or
' detect edits made on the shop side. The cleanup routines list remote ids, excluding records
' flagged deleted when the resource schema has such a field, and then either delete remote items
' that have no local mapping or drop local mappings whose remote item is gone. ImportOnlyItem
' fetches one list URL and raises Pre, then Process once per listed element, then Post.
Imports System.Text
Imports System.Xml
Imports FirebirdSql.Data.FirebirdClient
Imports System.Xml.Linq
Imports System.Net
Imports AppCore
Imports melredor.App

Namespace Prestashop

    ''' <summary>
    ''' Subclasses supply Run, Setup and Cleanup; the helpers below do all their web calls through
    ''' ImporterMain, so it must be set before any of them is used.
    ''' </summary>
    Public MustInherit Class WSItemBase
        Implements Integrations.Prestashop.IWSItem

        Sub New(main As Prestashop)
            Me.ImporterMain = main
        End Sub

        Public Property ImporterMain As Prestashop

        Public MustOverride Sub Run(ddx As melredor.MelreDorContext) Implements IWSItem.Run
        Public MustOverride Sub Setup(ddx As melredor.MelreDorContext) Implements IWSItem.Setup
        Public MustOverride Sub Cleanup(ddx As melredor.MelreDorContext) Implements IWSItem.Cleanup

        Public Event ItemProgress(total As Integer, currentpos As Integer, msg As String) Implements IWSItem.ItemProgress
        ''' <summary>
        ''' In VB a derived class cannot use RaiseEvent on an event declared in its base class, so
        ''' subclasses and the helpers here report progress through this method.
        ''' </summary>
        Public Sub RaiseItemProgress(total As Integer, currentpos As Integer, msg As String)
            RaiseEvent ItemProgress(total, currentpos, msg)
        End Sub

        Public Property Title As String Implements IWSItem.Title

        ''' <summary>
        ''' Trims, removes every ^ &lt; &gt; ; = # { } and then cuts the result to leng characters,
        ''' so the limit applies to the cleaned text; " A&lt;b&gt;#1 " becomes "Ab1". Bad characters
        ''' are first turned into Chr(0) and then all Chr(0) are dropped, so any NUL already in the
        ''' input is removed too. Nothing is returned unchanged.
        ''' </summary>
        Public Function string2CatalogName(s As String, Optional leng As Integer = 127) As String
            If s Is Nothing Then Return s
            s = s.Trim
            Dim bad_chars As New List(Of Char)
            bad_chars.AddRange("^<>;=#{}")
            For Each c As Char In bad_chars
                s = s.Replace(c, Chr(0))
            Next
            s = s.Replace(Chr(0), "")
            s = Microsoft.VisualBasic.Left(s, leng)
            Return s
        End Function

        ''' <summary>
        ''' Keeps only letters and whitespace and caps the result at 255 characters; "O'Neil 3rd"
        ''' becomes "ONeil rd". For Each walks the original string, and each Replace turns every
        ''' copy of the rejected character into Chr(0), which is stripped at the end.
        ''' </summary>
        Public Function makeCustomerName(s As String) As String
            If s Is Nothing Then Return s
            s = s.Trim
            Dim c As Char
            For Each c In s
                If Char.IsLetter(c) Or Char.IsWhiteSpace(c) Then

                Else
                    s = s.Replace(c, Chr(0))
                End If
            Next
            s = s.Replace(Chr(0), "")
            s = Microsoft.VisualBasic.Left(s, 255)
            Return s
        End Function

        ''' <summary>
        ''' Same as string2CatalogName but also strips &amp;. Trimming happens before removal, so
        ''' "Fish &amp; Chips" becomes "Fish  Chips" with two inner spaces.
        ''' </summary>
        Public Function string2name(s As String, Optional leng As Integer = 127) As String
            If s Is Nothing Then Return s
            s = s.Trim
            Dim bad_chars As New List(Of Char)
            bad_chars.AddRange("^<>;=#{}&")
            For Each c As Char In bad_chars
                s = s.Replace(c, Chr(0))
            Next
            s = s.Replace(Chr(0), "")
            s = Microsoft.VisualBasic.Left(s, leng)
            Return s
        End Function

        ''' <summary>
        ''' Passes the text through TextFromHTML first and then applies the string2name filter and
        ''' length limit to the result.
        ''' </summary>
        Public Function textonly(s As String, leng As Integer) As String
            If s Is Nothing Then Return s
            s = csharpworkarounds.csUtil.TextFromHTML(s)
            Return string2name(s, leng)
        End Function

        ''' <summary>
        ''' Unlike the other helpers, Nothing becomes an empty string here rather than being passed
        ''' back. No characters are filtered; the text is only trimmed and truncated.
        ''' </summary>
        Public Function stringlimit(s As String, leng As Integer) As String
            If s Is Nothing Then
                s = ""
            End If
            s = s.Trim
            s = Microsoft.VisualBasic.Left(s, leng)
            Return s
        End Function

        ''' <summary>
        ''' The invariant culture keeps the output as yyyy-MM-dd whatever the machine's regional
        ''' settings are.
        ''' </summary>
        Public Function date2string(td As Date) As String
            Dim ic As System.Globalization.CultureInfo
            ic = System.Globalization.CultureInfo.InvariantCulture
            Dim r As String
            r = td.ToString("yyyy-MM-dd", ic)
            Return r
        End Function
        ''' <summary>
        ''' The time part is literal text, so the output is always the date followed by 00:00:00,
        ''' whatever time td holds.
        ''' </summary>
        Public Function date2stringDateTimeStart(td As Date) As String
            Dim ic As System.Globalization.CultureInfo
            ic = System.Globalization.CultureInfo.InvariantCulture
            Dim r As String
            r = td.ToString("yyyy-MM-dd 00:00:00", ic)
            Return r
        End Function
        ''' <summary>
        ''' Gives the last second of td's day; a value at 14:30 still yields the date followed by
        ''' 23:59:59.
        ''' </summary>
        Public Function date2stringDateTimeEnd(td As Date) As String
            Dim ic As System.Globalization.CultureInfo
            ic = System.Globalization.CultureInfo.InvariantCulture
            Dim r As String
            r = td.ToString("yyyy-MM-dd 23:59:59", ic)
            Return r
        End Function

        ''' <summary>
        ''' removes invalid characters from XML string or name etc.
        ''' </summary>
        Public Function sanitize(s As String) As String
            ' Each UTF-16 unit is tested on its own, and IsXmlChar rejects surrogate halves, so
            ' characters outside the Basic Multilingual Plane, such as emoji, are dropped along
            ' with control characters.
            Dim sb As StringBuilder = New StringBuilder()
            For Each c As Char In s
                If XmlConvert.IsXmlChar(c) Then
                    sb.Append(c)
                End If
            Next

            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Builds a URL slug. It lowercases, turns spaces into hyphens, keeps only a-z, 0-9 and
        ''' '-', collapses hyphen runs and caps the result at 127 characters. For example, "Red
        ''' Shoes!" becomes "red--shoes!", then "red--shoes", then "red-shoes". Accented letters and
        ''' underscores are removed rather than transliterated.
        ''' </summary>
        Function string2url(s As String)
            s = s.Trim
            s = s.ToLower
            s = s.Replace(" ", "-")

            Dim bad_chars As New List(Of Char)

            Dim allr As String
            allr = "ABCDEFGHIJKLMNOPQRSTUVWXYZ1234567890".ToLowerInvariant
            bad_chars.AddRange(allr)
            bad_chars.Add("-"c)

            For Each c As Char In s
                If Not bad_chars.Contains(c) Then
                    s = s.Replace(c, "")
                End If
            Next

            While s.Contains("--")
                s = s.Replace("--", "-")
            End While

            ' The exact slug "tools" gets a trailing hyphen, so that value is never returned as
            ' is.
            If s = "tools" Then s = "tools-"

            s = Microsoft.VisualBasic.Left(s, 127)

            Return s
        End Function

        ''' <summary>
        ''' Runs only when RemoveUnused is set. It deletes from the shop every item of this resource
        ''' whose id is not among the PRESTASHOP_IDs mapped locally for this object pair and site.
        ''' If listing fails partway, a notice is queued, and any ids already collected are still
        ''' deleted.
        ''' </summary>
        Sub DeleteNotExportedOnPrestashop(mapper As Core_Prestashop_LinkMapper, ddx As melredor.MelreDorContext, xmlname As String, urlname As String)
            If Not ImporterMain.RemoveUnused Then Exit Sub

            Dim deleted As String
            Dim itemdoc As XElement
            Dim trash_id As New List(Of String)

            Dim mapped As List(Of String)
            ' Ids are compared as strings, so the remote id text must match the stored
            ' PRESTASHOP_ID text exactly.
            mapped = ddx.getSQLScalarValues(Of String)("select PRESTASHOP_ID from CORE_PRESTASHOP_LINK where PRESTASHOP_OBJECT=@psobname AND local_object=@locob AND siteno=@siteno", New With {.psobname = mapper.ps_ob, .locob = mapper.local_ob, .siteno = ImporterMain.siteno})


            Dim getURL As String
            Try
                Dim url_allitems As String
                url_allitems = ImporterMain.buildAPIUrl("/{0}?schema=synopsis", urlname)
                Dim xml_allitems As XElement
                xml_allitems = ImporterMain.WebGet(url_allitems, 0, 5)


                ' The synopsis schema is fetched first. If the resource has a deleted field, the
                ' listing filters on deleted=0, so records flagged deleted are neither collected
                ' nor deleted again.
                If xml_allitems.Descendants("deleted").Count > 0 Then
                    getURL = ImporterMain.buildAPIUrl("/{0}?display=[id]&filter[deleted]=0", urlname)
                Else
                    getURL = ImporterMain.buildAPIUrl("/{0}?display=[id]", urlname)
                End If

                Dim xml As XElement
                xml = ImporterMain.WebGet(getURL, 0, 5)
                For Each xprd As XElement In xml.Descendants(xmlname)
                    deleted = CStr(xprd.Element("id"))

                    If Not mapped.Contains(deleted) Then
                        trash_id.Add(deleted)
                    End If
                Next
            Catch ex As RestWebException
                ImporterMain.Notices.Enqueue(String.Format("Could not clean up {0} - {1}", urlname, ex.FullMessage))
            Catch ex As Exception
                ImporterMain.Notices.Enqueue(String.Format("Could not clean up {0} - {1}", urlname, ex.Message))
            End Try

            For Each id As String In trash_id
                ' The position passed is the zero-based index of the id in the list.
                RaiseItemProgress(trash_id.Count, trash_id.IndexOf(id), String.Format("Removing item from web:{0}", id))

                Dim url As String
                url = ImporterMain.buildAPIUrl("/" & urlname & "/{0}", id)
                Try
                    ImporterMain.WebDelete(url)
                Catch ex As RestWebException
                    ' A 404 means the item is already gone and is ignored. Other failures become
                    ' notices, and the loop goes on with the next id.
                    If ex.statuscode <> Net.HttpStatusCode.NotFound Then
                        ImporterMain.Notices.Enqueue(String.Format("Could not delete {0} psID:{1} - {2}", urlname, id, ex.FullMessage))
                    End If

                Catch ex As Exception
                    ImporterMain.Notices.Enqueue(String.Format("Could not delete {0} psID:{1} - {2}", urlname, id, ex.Message))
                End Try

            Next
        End Sub


        ''' <summary>
        ''' Performs the same deleted-field probe as the cleanup routines and returns a list URL
        ''' with the caller's display spec, for example "[id,name]". Each call costs one extra GET
        ''' of the schema.
        ''' </summary>
        Function BuildNotDeletedURL(urlname As String, display As String) As String
            Dim url_allitems As String
            url_allitems = ImporterMain.buildAPIUrl("/{0}?schema=synopsis", urlname)
            Dim xml_allitems As XElement
            xml_allitems = ImporterMain.WebGet(url_allitems, 0, 5)

            Dim getURL As String

            If xml_allitems.Descendants("deleted").Count > 0 Then
                getURL = ImporterMain.buildAPIUrl("/{0}?display={1}&filter[deleted]=0", urlname, display)
            Else
                getURL = ImporterMain.buildAPIUrl("/{0}?display={1}", urlname, display)
            End If
            Return getURL
        End Function

        ''' <summary>
        ''' Skipped in FastUpdate mode or when VerifyServerSide is off. Otherwise it removes every
        ''' local mapping whose shop id is not in the remote listing of non-deleted records, so a
        ''' record flagged deleted on the shop loses its mapping.
        ''' </summary>
        Sub RemoveNotExistOnWebNotDeleted(ByRef mapper As Core_Prestashop_LinkMapper, ddx As melredor.MelreDorContext, xmlname As String, urlname As String)
            If ImporterMain.SyncMode = PrestashopSyncModes.FastUpdate Then
                Exit Sub
            End If

            If Not ImporterMain.VerifyServerSide Then
                Exit Sub
            End If

            Dim getURL As String
            getURL = ImporterMain.buildAPIUrl("/{0}?schema=synopsis", urlname)
            Dim xml_allitems As XElement
            xml_allitems = ImporterMain.WebGet(getURL, 0, 5)

            If xml_allitems.Descendants("deleted").Count > 0 Then
                getURL = ImporterMain.buildAPIUrl("/{0}?display=[id]&filter[deleted]=0", urlname)
            Else
                getURL = ImporterMain.buildAPIUrl("/{0}?display=[id]", urlname)
            End If

            Dim xml As XElement
            xml = ImporterMain.WebGet(getURL, 0, 5)

            Dim exists_id As New List(Of Integer)
            Dim ide As Integer

            For Each xitem As XElement In xml.Descendants(xmlname)
                ' A missing or non-numeric id throws here and aborts the method, unlike
                ' RemoveNotExistOnWeb.
                ide = CInt(xitem.Element("id").Value)
                exists_id.Add(ide)
            Next

            ' The mapper values are copied first, so DeleteByPrestashopID can change the mapper
            ' during the loop. Each string value is converted to Integer by the loop variable, and
            ' a non-numeric value would throw.
            For Each ix As Integer In New List(Of String)(mapper.Values)
                If Not exists_id.Contains(ix) Then
                    mapper.DeleteByPrestashopID(ddx, ix)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same gating and reconciliation as RemoveNotExistOnWebNotDeleted, but without the deleted
        ''' filter, so items flagged deleted still count as existing. Elements whose id cannot be
        ''' read are silently skipped.
        ''' </summary>
        Sub RemoveNotExistOnWeb(ByRef mapper As Core_Prestashop_LinkMapper, ddx As melredor.MelreDorContext, xmlname As String, urlname As String)
            If ImporterMain.SyncMode = PrestashopSyncModes.FastUpdate Then
                Exit Sub
            End If

            If Not ImporterMain.VerifyServerSide Then
                Exit Sub
            End If

            RaiseItemProgress(0, 0, "Checking for remote deleted")
            Dim getURL As String
            getURL = ImporterMain.buildAPIUrl("/{0}?display=[id]", urlname)
            Dim xml As XElement
            xml = ImporterMain.WebGet(getURL, 0, 5)

            Dim exists_id As New List(Of Integer)
            Dim ide As Integer
            For Each xitem As XElement In xml.Descendants(xmlname)
                Try
                    ide = CInt(xitem.Element("id").Value)
                    exists_id.Add(ide)
                Catch ex As Exception

                End Try
            Next

            For Each ix As Integer In New List(Of String)(mapper.Values)
                If Not exists_id.Contains(ix) Then
                    mapper.DeleteByPrestashopID(ddx, ix)
                End If
            Next
        End Sub


        ''' <summary>
        ''' A Nothing psID means create; otherwise update the item. The return value is the shop's
        ''' response on a successful write, or itemxml.Root when nothing changed. When a 400 or 500
        ''' is turned into a notice, it is whatever xret held at that point, which is Nothing if the
        ''' POST or PUT itself failed. Callers must pass XML whose root contains an element named
        ''' xmlname, because the id is appended there.
        ''' </summary>
        Function AddUpdateXML(ByRef mapper As Core_Prestashop_LinkMapper, ddx As melredor.MelreDorContext, psID As String, localID As String, itemxml As XDocument, xmlname As String, urlname As String, Optional ByVal ForceRemoteVerify As Boolean = False) As XElement
            Dim xnbsp As XNamespace = XNamespace.Get("")
            Dim xName As XName = xnbsp.GetName("id")


            ' do_remote_verify ends True exactly when VerifyServerSide or ForceRemoteVerify is
            ' True, whatever the sync mode.
            Dim do_remote_verify As Boolean
            do_remote_verify = False
            If ImporterMain.SyncMode = PrestashopSyncModes.FastUpdate Then do_remote_verify = False
            If ImporterMain.VerifyServerSide = True Then do_remote_verify = True
            If ForceRemoteVerify = True Then do_remote_verify = True

            Dim xret As XElement
            xret = Nothing


            If psID Is Nothing Then
                Dim url_add As String
                url_add = ImporterMain.buildAPIUrl("/" & urlname)


                Dim xmlstr As String
                Try
                    xmlstr = itemxml.ToString
                Catch ex As Exception

                    Throw
                End Try

                Try
                    xret = ImporterMain.WebPost(url_add, xmlstr, 0, 5)

                    Try
                        ' A missing id element is reported with a descriptive exception. The id is
                        ' converted with CInt and kept as text in psID.
                        psID = CInt(xret.Element(xmlname).Element("id").Value)
                    Catch ex As System.NullReferenceException
                        Throw New Exception(String.Format("Prestashop Failed To Return ID For New Resource '{0}' at {1}", xmlname, url_add))
                    End Try
                    ' The id is appended before hashing because the update path also appends it
                    ' before hashing (see 374); without it the stored payload hash would never
                    ' match on the next run, and every item would be put again.
                    itemxml.Root.Element(xmlname).Add(New XElement(xName, psID))

                    mapper.setMap(ddx, localID, psID, AppCore.Utils.SHA1string(itemxml.ToString))
                    Dim currentcontent As String
                    ' The shop's copy is fetched and hashed so the verify step can later detect
                    ' edits made on the shop side.
                    currentcontent = ImporterMain.WebGet(ImporterMain.buildAPIUrl("/" & urlname & "/{0}", psID), 0, 5).ToString
                    mapper.setServerContent(ddx, localID, AppCore.Utils.SHA1string(currentcontent))
                Catch ex As RestWebException
                    ' 500 and 400 responses are not rethrown. They become notices that include the
                    ' request XML, plus the response body when it contains an <error> element; any
                    ' other status is rethrown.
                    If ex.statuscode = Net.HttpStatusCode.InternalServerError Then
                        Dim nfo As String
                        nfo = String.Format("{0} #{1} prestashop internal error", xmlname, localID)
                        If Not ex.ResponseContent.Contains("<error>") Then
                        Else
                            nfo = nfo & vbCrLf & "Response:" & vbCrLf & ex.ResponseContent
                        End If

                        nfo = nfo & vbCrLf & "Request:" & vbCrLf & xmlstr

                        ImporterMain.Notices.Enqueue(nfo)
                    ElseIf ex.statuscode = Net.HttpStatusCode.BadRequest Then
                        Dim nfoBR As String
                        nfoBR = String.Format("{0} #{1} Bad Request", xmlname, localID)
                        If Not ex.ResponseContent.Contains("<error>") Then
                        Else
                            nfoBR = nfoBR & vbCrLf & "Response:" & vbCrLf & ex.ResponseContent
                        End If

                        nfoBR = nfoBR & vbCrLf & "Request:" & vbCrLf & xmlstr
                        ImporterMain.Notices.Enqueue(nfoBR)
                    Else
                        Throw
                    End If
                End Try
            Else
                Dim url_add As String
                url_add = ImporterMain.buildAPIUrl("/" & urlname & "/{0}", psID)

                itemxml.Root.Element(xmlname).Add(New XElement(xName, psID))

                Dim strxml As String
                strxml = itemxml.ToString
                Dim newsha As String
                newsha = AppCore.Utils.SHA1string(strxml)

                Dim putme As Boolean
                putme = False
                Dim sha As String
                sha = mapper.getPayload(ddx, localID)
                ' A PUT is needed when the stored payload hash differs from the new one, which
                ' includes the case where no hash was stored.
                If sha = newsha Then Else putme = True

                ' Local data is unchanged here, so the stored server-content hash is compared with
                ' a fresh GET. A difference means the shop copy was altered, and the item is put
                ' again to overwrite it.
                If do_remote_verify = True And putme = False Then
                    Dim sha2 As String


                    Dim currentcontent As String

                    Try
                        sha2 = mapper.getServerContent(ddx, localID)
                        currentcontent = ImporterMain.WebGet(url_add, 0, 5).ToString
                        If sha2 = AppCore.Utils.SHA1string(currentcontent) Then Else putme = True
                    Catch ex As RestWebException
                        ' The remote item is gone. The mapping is dropped, the id added at 374 is
                        ' removed, and the method recurses with psID Nothing to create the item
                        ' again; other errors propagate.
                        If ex.statuscode = Net.HttpStatusCode.NotFound Then

                            mapper.Delete(ddx, localID)

                            itemxml.Root.Element(xmlname).Element("id").Remove()
                            Return Me.AddUpdateXML(mapper, ddx, Nothing, localID, itemxml, xmlname, urlname)
                        End If
                        Throw
                    End Try
                End If

                If putme Then
                    Try
                        xret = ImporterMain.WebPut(url_add, strxml, 0, 5)

                        Dim thepshId As String
                        ' If the shop answers with a different id, the item is remapped to that id
                        ' and url_add is repointed, so the server-content hash below is taken from
                        ' the right resource.
                        thepshId = CInt(xret.Element(xmlname).Element("id").Value)
                        If thepshId <> psID Then
                            mapper.Delete(ddx, localID)
                            mapper.setMap(ddx, localID, thepshId, newsha)
                            url_add = ImporterMain.buildAPIUrl("/" & urlname & "/{0}", thepshId)
                        Else
                            mapper.setPayload(ddx, localID, newsha)
                        End If
                        Dim pres_ToSha As String
                        pres_ToSha = ImporterMain.WebGet(url_add, 0, 5).ToString
                        mapper.setServerContent(ddx, localID, AppCore.Utils.SHA1string(pres_ToSha))
                    Catch ex As RestWebException


                        ' A 404 on PUT uses the same recreate path as the verify step; 400 and 500
                        ' become notices and the method returns normally.
                        If ex.statuscode = Net.HttpStatusCode.NotFound Then

                            mapper.Delete(ddx, localID)

                            itemxml.Root.Element(xmlname).Element("id").Remove()
                            Return Me.AddUpdateXML(mapper, ddx, Nothing, localID, itemxml, xmlname, urlname)
                        ElseIf ex.statuscode = Net.HttpStatusCode.BadRequest Then
                            Dim nfoBR As String
                            nfoBR = String.Format("{0} #{1} Bad Request", xmlname, localID)
                            If Not ex.ResponseContent.Contains("<error>") Then
                            Else
                                nfoBR = nfoBR & vbCrLf & "Response:" & vbCrLf & ex.ResponseContent
                            End If

                            nfoBR = nfoBR & vbCrLf & "Request:" & vbCrLf & strxml
                            ImporterMain.Notices.Enqueue(nfoBR)
                        ElseIf ex.statuscode = Net.HttpStatusCode.InternalServerError Then
                            Dim nfo As String
                            nfo = String.Format("{0} #{1} prestashop internal error", xmlname, localID)
                            If Not ex.ResponseContent.Contains("<error>") Then
                            Else
                                nfo = nfo & vbCrLf & "Response:" & vbCrLf & ex.ResponseContent
                            End If

                            nfo = nfo & vbCrLf & "Request:" & vbCrLf & strxml

                            ImporterMain.Notices.Enqueue(nfo)

                        Else
                            Throw
                        End If

                    End Try
                Else
                    ' Nothing was sent, so the local document root, with its id added, is returned
                    ' in place of a server response.
                    xret = itemxml.Root
                End If
            End If
            Return xret
        End Function

        ''' <summary>
        ''' Formats twice: Title, message and position first, then args fill placeholders left in
        ''' msg. Title "Products", msg "Item {0}", args "42", position 3 of 10 gives "Products:Item
        ''' 42 [3 of 10]".
        ''' </summary>
        Protected Sub ReportProgress(total As Integer, currentpos As Integer, msg As String, ParamArray args As String())
            msg = String.Format("{0}:{1} [{2} of {3}]", Me.Title, msg, currentpos, total)
            RaiseItemProgress(total, currentpos, String.Format(msg, args))
        End Sub

    End Class

    ''' <summary>
    ''' A read-only item: it downloads one list and hands each element to Process handlers, with
    ''' nothing posted back. Subclasses set URL_list and XML_list_elm.
    ''' </summary>
    Public MustInherit Class ImportOnlyItem(Of T)
        Inherits WSItemBase

        Public Property URL_list As String
        Protected Property XML_list_elm As String

        Public Event Process(ddx As melredor.MelreDorContext, xml As XElement)
        Public Event Pre(ddx As melredor.MelreDorContext)

        Public Event Post(ddx As melredor.MelreDorContext)

        Sub New(main As Prestashop)
            MyBase.New(main)
        End Sub

        ''' <summary>
        ''' The whole import is skipped in FastUpdate mode. The order is Pre, one GET of the list,
        ''' per-element Process, then Post; the 100/0 progress values only carry the phase text.
        ''' </summary>
        Public Overrides Sub Run(ddx As melredor.MelreDorContext)
            If ImporterMain.SyncMode = PrestashopSyncModes.FastUpdate Then Exit Sub
            ReportProgress(100, 0, String.Format("Pre:{0}", Me.Title))
            __RaiseEventPre(ddx)
            ReportProgress(100, 0, String.Format("Retrieving:{0}", Me.Title))
            Dim geturl As String
            ' URL_list is passed as the format argument with no values, so it must not contain
            ' brace placeholders.
            geturl = ImporterMain.buildAPIUrl(Me.URL_list)


            Dim xml As XElement
            xml = ImporterMain.WebGet(geturl, 0, 5)

            ReportProgress(100, 0, String.Format("Processing:{0}", Me.Title))
            ProcessList(ddx, xml)
            __RaiseEventPost(ddx)

        End Sub

        ''' <summary>
        ''' Nothing to undo after an import; Setup is still left to subclasses.
        ''' </summary>
        Public Overrides Sub Cleanup(ddx As melredor.MelreDorContext)
        End Sub

        Public Sub __RaiseEventPre(ddx As melredor.MelreDorContext)
            ' A blank Title falls back to ToString, which gives the type name unless overridden.
            ' The first progress line in Run is built before this default is applied.
            If String.IsNullOrEmpty(Me.Title) Then Me.Title = Me.ToString
            RaiseEvent Pre(ddx)

        End Sub

        Public Sub __RaiseEventProcess(ddx As melredor.MelreDorContext, xml As XElement)
            RaiseEvent Process(ddx, xml)
        End Sub

        ''' <summary>
        ''' Matches XML_list_elm at any depth. Count walks the query once and the loop walks it
        ''' again. The index is one-based, so three items report 1, 2 and 3 of 3, and an empty list
        ''' raises no Process events.
        ''' </summary>
        Public Sub ProcessList(ddx As melredor.MelreDorContext, xml As XElement)
            Dim iterxml As IEnumerable(Of XElement)
            iterxml = xml.Descendants(XML_list_elm)
            _mcount = iterxml.Count
            _current_idx = 1

            For Each itm As XElement In iterxml
                ReportProgress(_mcount, _current_idx, "Processing...")

                __RaiseEventProcess(ddx, itm)
                _current_idx = _current_idx + 1
            Next

        End Sub

        ''' <summary>
        ''' Kept public so Process handlers can read the current position and total while they run.
        ''' </summary>
        Public Property _mcount As Integer = 0
        Public Property _current_idx As Integer = 0

        Public Sub __RaiseEventPost(ddx As melredor.MelreDorContext)
            RaiseEvent Post(ddx)
        End Sub

    End Class
End Namespace
