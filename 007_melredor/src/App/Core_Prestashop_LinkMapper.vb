' Keeps an in-memory map from local record IDs to Prestashop IDs for one local object type, one
' Prestashop object type and one site, backed by rows in CORE_PRESTASHOP_LINK. retrieve cleans out
' null and duplicate rows, then fills both the base dictionary and a parallel cache of link
' records. setMap, Delete and the payload methods keep the table and both caches in step. Reverse
' lookups rebuild an inverted map on every call. The generic subclass binds the map to an entity
' type T so that links to records that no longer exist can be pruned.
Imports System.Collections.Concurrent
Imports melredor.DD
Imports melredor.DD.App

Namespace App

    Public Class Core_Prestashop_LinkMapper
        Inherits ConcurrentDictionary(Of String, String)

        ''' <summary>
        ''' Cache of the full link record per local ID, filled together with the base map (local ID
        ''' to Prestashop ID), so code that finds a key in the base map expects a record here too.
        ''' </summary>
        Private _linkobs As ConcurrentDictionary(Of String, Core_Prestashop_Link) = New ConcurrentDictionary(Of String, Core_Prestashop_Link)
        ''' <summary>
        ''' Collects every link removed through Delete or DeleteByPrestashopID for the caller to
        ''' inspect; nothing in this class clears it.
        ''' </summary>
        Public LinksDeleted As List(Of Core_Prestashop_Link) = New List(Of Core_Prestashop_Link)

        ''' <summary>
        ''' Inverts the map on each call, so it costs one pass over all keys. If two local IDs share
        ''' a Prestashop ID, the one enumerated last wins. Dictionary.Item throws
        ''' KeyNotFoundException for an unknown psID, which LocalObByPsID relies on.
        ''' </summary>
        Public Function ReverseLookup(psID As String) As String
            Dim d2 As Dictionary(Of String, String) = New Dictionary(Of String, String)
            For Each k In Keys
                d2(Me(k)) = k
            Next

            Return d2.Item(psID)
        End Function

        Public Function LocalIDList() As List(Of String)
            Return New List(Of String)(Keys)
        End Function

        Public Function GetLocalID(psID As String) As String
            Return ReverseLookup(psID)
        End Function

        Public Function ContainsPrestashopID(psID As String) As Boolean
            Dim d2 As Dictionary(Of String, String) = New Dictionary(Of String, String)
            For Each k In Keys
                d2(Me(k)) = k
            Next

            Return d2.ContainsKey(psID)
        End Function

        Public local_ob As String
        Public ps_ob As String
        Private siteno As Integer

        ''' <summary>
        ''' Object names are lowercased and trimmed here and again in retrieve, so queries and new
        ''' link rows always use the same normalized form.
        ''' </summary>
        Public Sub New(local_obP As String, ps_obP As String, sitenoP As Integer)
            local_ob = local_obP.ToLowerInvariant.Trim
            ps_ob = ps_obP.ToLowerInvariant.Trim
            siteno = sitenoP
            If sitenoP = 0 Then
                Throw New InvalidBizException("SiteNo Not Set(0)")
            End If
        End Sub

        Public Overridable Sub retrieve(ddx As MelreDorContext)
            Dim d2 As Dictionary(Of String, String) = New Dictionary(Of String, String)
            local_ob = local_ob.ToLowerInvariant.Trim
            ps_ob = ps_ob.ToLowerInvariant.Trim

            ' Runs before any lookup and is not limited to this mapper's objects or site: link
            ' rows missing either ID are removed table-wide.
            ddx.runSQL("DELETE from CORE_PRESTASHOP_LINK where LOCAL_ID is null or PRESTASHOP_ID  is null")

            Dim ddq As MelreDorQuery(Of Core_Prestashop_Link)

            ' Finds Prestashop IDs linked more than once for this mapping and deletes every row
            ' for them, not just the extras; for example, local 5→9 and local 6→9 both disappear.
            ' The local ID pass below does the same from the other side, so the loaded map is
            ' one-to-one.
            Dim RET As List(Of String) = ddx.getSQLScalarValues(Of String)("select PRESTASHOP_ID from CORE_PRESTASHOP_LINK where LOCAL_OBJECT = @localob and PRESTASHOP_OBJECT = @psob AND siteno = @siteno group by PRESTASHOP_ID having count(*) > 1",
                                                                            New With {.localob = local_ob, .psob = ps_ob, .siteno = siteno})

            For Each pS1 As String In RET
                ddx.runSQL("DELETE FROM CORE_PRESTASHOP_LINK WHERE LOCAL_OBJECT = @localob and PRESTASHOP_OBJECT = @psob AND siteno = @siteno AND PRESTASHOP_ID=@PRESTASHOP_ID",
                                                                New With {.localob = local_ob, .psob = ps_ob, .siteno = siteno, .PRESTASHOP_ID = pS1})

            Next

            RET = ddx.getSQLScalarValues(Of String)("select LOCAL_ID from CORE_PRESTASHOP_LINK where LOCAL_OBJECT = @localob and PRESTASHOP_OBJECT = @psob AND siteno = @siteno group by LOCAL_ID having count(*) > 1",
                                                                            New With {.localob = local_ob, .psob = ps_ob, .siteno = siteno})

            For Each pS1 As String In RET
                ddx.runSQL("DELETE FROM CORE_PRESTASHOP_LINK WHERE LOCAL_OBJECT = @localob and PRESTASHOP_OBJECT = @psob AND siteno = @siteno AND LOCAL_ID=@LOCAL_ID",
                                                                New With {.localob = local_ob, .psob = ps_ob, .siteno = siteno, .LOCAL_ID = pS1})

            Next

            ddq = New MelreDorQuery(Of Core_Prestashop_Link)(ddx)
            ddq.AddWhere("local_object", local_ob)
            ddq.AddWhere("prestashop_object", ps_ob)
            ddq.AddWhere("siteno", siteno)
            ddq.Run()
            ' Each surviving row fills both caches under the same local ID.
            For Each l As Core_Prestashop_Link In ddq.List
                Me(l.local_id) = l.prestashop_id
                _linkobs(l.local_id) = l
            Next

        End Sub

        ''' <summary>
        ''' Blank IDs are ignored. An existing link is reused and updated in place, otherwise a new
        ''' row is built for this mapping. The payload is always overwritten, so omitting it clears
        ''' any stored payload. Both caches are updated only after Save returns, so a failing save
        ''' leaves the map unchanged.
        ''' </summary>
        Public Sub setMap(ddx As MelreDorContext, local_id As String, prestashop_id As String, Optional payloadP As String = Nothing)
            Dim lnk As Core_Prestashop_Link

            If String.IsNullOrWhiteSpace(local_id) Then Exit Sub
            If String.IsNullOrWhiteSpace(prestashop_id) Then Exit Sub

            If ContainsKey(local_id) Then
                lnk = _linkobs(local_id)
            Else
                lnk = New Core_Prestashop_Link
                lnk.siteno = siteno
                lnk.local_object = local_ob
                lnk.local_id = local_id
                lnk.prestashop_object = ps_ob
            End If

            lnk.prestashop_id = prestashop_id
            lnk.payload = payloadP

            ddx.Save(lnk)

            Me(local_id) = prestashop_id
            _linkobs(local_id) = lnk

        End Sub

        ''' <summary>
        ''' Looks in the cache first. On a miss it queries the table for this mapping and local ID,
        ''' caches the first match in both maps, and returns Nothing when no row exists.
        ''' </summary>
        Private Function getLinkOb(ddx As MelreDorContext, local_id As String) As Core_Prestashop_Link
            Dim lnk As Core_Prestashop_Link = Nothing

            If ContainsKey(local_id) Then
                lnk = _linkobs(local_id)
            Else
                Dim ddq As MelreDorQuery(Of Core_Prestashop_Link) = New MelreDorQuery(Of Core_Prestashop_Link)(ddx)
                ddq.AddWhere("local_object", local_ob)
                ddq.AddWhere("prestashop_object", ps_ob)
                ddq.AddWhere("local_id", local_id)
                ddq.AddWhere("siteno", siteno)

                ddq.Run()

                If ddq.List.Count > 0 Then
                    lnk = ddq.List.Item(0)
                    _linkobs(local_id) = lnk
                    Me(local_id) = lnk.prestashop_id
                End If

            End If

            Return lnk
        End Function

        Public Function getPayload(ddx As MelreDorContext, local_id As String) As String
            Dim lnk As Core_Prestashop_Link

            lnk = getLinkOb(ddx, local_id)

            ' An unknown local ID yields an empty string instead of Nothing.
            If lnk Is Nothing Then Return ""
            Return lnk.payload
        End Function

        Public Function getServerContent(ddx As MelreDorContext, local_id As String) As String
            Dim lnk As Core_Prestashop_Link

            lnk = getLinkOb(ddx, local_id)

            If lnk Is Nothing Then Return ""
            Return AppCore.Utils.coalesceEmpty(lnk.server_content, lnk.payload)
        End Function

        Public Sub setPayload(ddx As MelreDorContext, local_id As String, payloadP As String)
            Dim lnk As Core_Prestashop_Link

            lnk = getLinkOb(ddx, local_id)

            If lnk Is Nothing Then Exit Sub
            lnk.payload = payloadP
            ' A deadlock on save is caught and dropped, and the cached record keeps the new
            ' payload either way.
            Try
                ddx.Save(lnk)
            Catch ex As DatabaseDeadlockException

            End Try

        End Sub

        Public Sub setServerContent(ddx As MelreDorContext, local_id As String, payloadP As String)
            Dim lnk As Core_Prestashop_Link

            lnk = getLinkOb(ddx, local_id)

            If lnk Is Nothing Then Exit Sub
            lnk.server_content = payloadP
            Try
                ddx.Save(lnk)
            Catch ex As DatabaseDeadlockException

            End Try

        End Sub

        ''' <summary>
        ''' Integer IDs become strings through implicit conversion, e.g. 42 becomes "42", so they
        ''' match keys only in that plain decimal form.
        ''' </summary>
        Public Sub Cleanup(ddx As MelreDorContext, idlist As IEnumerable(Of Integer))
            Dim strlist As New List(Of String)
            For Each id As Integer In idlist
                strlist.Add(id)
            Next

            Cleanup(ddx, strlist)
        End Sub

        Public Sub Cleanup(ddx As MelreDorContext, idlist As IEnumerable(Of String))
            Cleanup(ddx, idlist.ToList)
        End Sub

        ''' <summary>
        ''' Deletes every link whose local ID is not in idlist, inside one BeginSave/EndSave pair.
        ''' For example, keys {"1","2","3"} with idlist {"2"} deletes 1 and 3. Keys are copied first
        ''' because Delete removes entries while the loop runs.
        ''' </summary>
        Public Sub Cleanup(ddx As MelreDorContext, idlist As List(Of String))
            Dim keepflag As Boolean

            Dim idlistB As New List(Of String)(idlist)

            ddx.BeginSave

            For Each id As String In New List(Of String)(Keys)
                keepflag = False
                For Each idlinkotherdefaultcookie In idlistB
                    If idlinkotherdefaultcookie = id Then
                        keepflag = True
                    End If
                Next
                If keepflag = False Then
                    Delete(ddx, id)
                End If
            Next
            ddx.EndSave

        End Sub

        Public Sub Remove(id As String)
            ' Always throws, so entries can only be removed through Delete, which also removes the
            ' stored row and records it in LinksDeleted.
            Throw New Exception("DONOTUSE")
        End Sub

        ''' <summary>
        ''' Removes the entry from the base map, deletes the row and records it. An ID with no link
        ''' anywhere is silently ignored.
        ''' </summary>
        Public Sub Delete(ddx As MelreDorContext, local_id As String)
            Dim lnk As Core_Prestashop_Link

            lnk = getLinkOb(ddx, local_id)

            If lnk IsNot Nothing Then
                TryRemove(local_id, Nothing)
                ddx.Delete(lnk)
                LinksDeleted.Add(lnk)
            End If

        End Sub

        Public Sub DeleteByPrestashopID(ddx As MelreDorContext, remote_id As String)
            Dim lnk As Core_Prestashop_Link
            ' ReverseLookup throws KeyNotFoundException when remote_id is not mapped, so no
            ' deletion happens then.
            Dim local_id As String = ReverseLookup(remote_id)

            lnk = getLinkOb(ddx, local_id)

            If lnk IsNot Nothing Then
                TryRemove(local_id, Nothing)
                ddx.Delete(lnk)
                LinksDeleted.Add(lnk)
            End If

        End Sub

        ''' <summary>
        ''' Returns the largest value that parses as an integer and skips non-numeric ones, starting
        ''' from 0. For example, {"12","abc","7"} gives 12, and a map of only non-numeric or
        ''' negative values gives 0.
        ''' </summary>
        Public Function HighestPrestashopID() As Integer
            Dim i As Integer
            Dim i2 As Integer

            If Count > 0 Then
                i = 0
                i2 = 0
                For Each v As String In Values
                    If Integer.TryParse(v, i2) Then
                        i = Math.Max(i, i2)
                    End If
                Next
                Return i
            Else
                Return 0
            End If

        End Function

    End Class

    ''' <summary>
    ''' Binds the map to an entity type T whose primary keys are the local IDs, so links can be
    ''' resolved to records and pruned when their records are gone.
    ''' </summary>
    Public Class Core_Prestashop_LinkMapper(Of T As {DDbase, New})
        Inherits Core_Prestashop_LinkMapper

        ''' <summary>
        ''' Returns Nothing both when psID is not mapped and when the mapped record cannot be
        ''' loaded.
        ''' </summary>
        Public Function LocalObByPsID(ddx As MelreDorContext, psID As String) As T

            Dim ob As T
            Dim ID As Integer

            Try
                ID = CInt(ReverseLookup(psID))
                ob = ddx.Load(Of T)(ID)

            Catch ex As KeyNotFoundException
                Return Nothing

            Catch ex As DatabaseNotFoundException
                Return Nothing

            End Try

            Return ob

        End Function

        Public Sub New(local_obP As String, ps_obP As String, shopnoP As Integer)

            MyBase.New(local_obP, ps_obP, shopnoP)

        End Sub

        ''' <summary>
        ''' Reads every primary key of T's table as strings and deletes links whose local ID is not
        ''' among them. The comparison is exact string equality, so keys must be stored in the same
        ''' text form the database returns.
        ''' </summary>
        Private Sub removedeleted(ddx As MelreDorContext)

            Dim ob As T = New T
            Dim strsql As String
            Dim existingpks As List(Of String)

            strsql = String.Format("SELECT {0} FROM {1}", ob.__pkcolname, ob.__table)

            existingpks = New List(Of String)
            existingpks = ddx.getSQLScalarValues(Of String)(strsql, Nothing)

            removeallnotinlistA(ddx, existingpks)
        End Sub

        Public Sub removeallnotinlistA(ddx As MelreDorContext, existingpks As List(Of String))
            For Each key In New List(Of String)(Keys)
                If existingpks.Contains(key) = False Then
                    Delete(ddx, key)
                End If
            Next

        End Sub

        Public Sub removeallnotinlistB(ddx As MelreDorContext, existingpks As IEnumerable(Of String))

            Dim lstB As List(Of String) = New List(Of String)

            For Each v In existingpks
                lstB.Add(v)
            Next

            removeallnotinlistA(ddx, lstB)
        End Sub

        ''' <summary>
        ''' Loading always runs before pruning, because pruning works on the keys that loading put
        ''' into the map.
        ''' </summary>
        Public Overrides Sub retrieve(ddx As MelreDorContext)

            MyBase.retrieve(ddx)
            removedeleted(ddx)

        End Sub

        ''' <summary>
        ''' Loads without the pruning pass, leaving links to missing records in place.
        ''' </summary>
        Public Sub retrievenoautodeleteremoved(ddx As MelreDorContext)

            MyBase.retrieve(ddx)

        End Sub

        ''' <summary>
        ''' Linear scan over all mapped Prestashop IDs.
        ''' </summary>
        Public Function ContainsValue(prestaID As String) As Boolean
            Return Values.Contains(prestaID)
        End Function

    End Class

End Namespace
