Imports melredor.DD
Imports melredor.DD.App
Namespace App
''' <summary>
''' Caches the subscribe links for one entity type, and for one supplier when one is given, indexed
''' both by local id and by remote id. Lookups that miss the cache fall back to the database unless
''' CheckDatabaseWhenNotInCache is False.
''' </summary>
Public Class Core_Brisavex_SubscribeLookup
    Private _list As MelreDorBindingList(Of Core_Brisavex_Subscribe)
    Private _ent As Core_Brisavex_Entitytype
    Private _supplierno As Integer
    Private _localKeyMap As New Dictionary(Of String, Core_Brisavex_Subscribe)
    Private _remoteKeyMap As New Dictionary(Of String, Core_Brisavex_Subscribe)
    Private _lock As New Object

    ''' <summary>
    ''' When False, a cache miss returns Nothing without querying the database.
    ''' </summary>
    Public CheckDatabaseWhenNotInCache As Boolean = True

    ReadOnly Property All() As MelreDorBindingList(Of Core_Brisavex_Subscribe)
        Get
            Return _list
        End Get
    End Property

    ''' <summary>
    ''' Loads links newest first. A limit of zero or less loads every row.
    ''' </summary>
    Sub Run(ddx As MelreDorContext, ent As Core_Brisavex_Entitytype, supplierno As Integer, limit As Integer)
        ' Links saved without a supplier are claimed for this supplier first, so the supplier
        ' filter below also picks them up.
        If supplierno > 0 Then
            ddx.runSQL("UPDATE Core_Brisavex_Subscribe SET supplierno = @supplierno WHERE entityno=@entityno AND supplierno is null", New With {.entityno = ent.entityno, .supplierno = supplierno})
        End If
        Dim q As New MelreDorQuery(Of Core_Brisavex_Subscribe)(ddx)
        q.AddWhere("entityno", ent.entityno)
        If supplierno > 0 Then
            q.AddWhere("supplierno", supplierno)
        End If
        q.AddOrderBy("subno DESC")

        If limit > 0 Then
            q.Run(limit, 1)
        Else
            q.Run()
        End If
        SyncLock Me._lock
            _supplierno = supplierno
            _ent = ent
            _list = q.List

            'Keep a lookup each way
            _localKeyMap.Clear()
            _remoteKeyMap.Clear()
            Dim b As Core_Brisavex_Subscribe
            ' The list is ordered by subno descending and later rows overwrite earlier ones. So when a
            ' key repeats, the map keeps the row with the lowest subno.
            For Each b In _list
                _localKeyMap(b.local_id) = b
                _remoteKeyMap(b.remote_id) = b
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' T is the local record type. Cached links whose local_id is no longer a primary key of T are
    ''' deleted. When scoped to no supplier, duplicate links for the whole entity are then removed.
    ''' </summary>
    Sub CleanupLocalDeleted(Of T As {DDbase, New})(ddx As MelreDorContext)
        Dim dirty As Boolean = False
        'Find All items that came from subscribe, which have been deleted, then remove anything in extlink and the subscribe core record
        ddx.BeginSave()
        'Vars subno to hash then delete anything with key not there from SI..
        Dim dlookup As New MelreDorQuery(Of T)(ddx)
        ' Despite the name, this holds the keys of T rows that still exist.
        Dim deletedcustlocal As List(Of Integer) = ddx.getSQLScalarValuesInteger(dlookup.asPKSubSelect)
        Dim tobedeleted As New List(Of Core_Brisavex_Subscribe)
        ' Rows are collected first and deleted in a second loop, so _list is not changed while it
        ' is being enumerated.
        For Each c In Me._list
            If Not deletedcustlocal.Contains(c.local_id) Then
                tobedeleted.Add(c)
            End If
        Next
        For Each bd In tobedeleted
            Me._list.Delete(ddx, bd)
            dirty = True
        Next

        ddx.EndSave()

        ' The duplicate checks only run when scoped to no supplier, and they cover every link of
        ' the entity.
        If Me._supplierno = 0 Then
            'Now see if any duplicates in remote... if so only if one of the dups is gone should we delete the core_brisavex_subscribe
            Dim dups = ddx.getSQLvalues("select REMOTE_ID,count(*) from CORE_BRISAVEX_SUBSCRIBE where ENTITYNO = @entityno group by REMOTE_ID having count(*) > 1  order by count(*) desc", New With {.entityno = _ent.entityno})

            'Sometimes two entitities may be mapped into the same local entity (Eg in a subsuppsub on insert).  In this case
            'the first is deleted if marked for delete in MYOB but not the second (in the subsuppsub) - as it is treated as a DELETE event
            Dim dups2 = ddx.getSQLvalues("select LOCAL_ID,count(*) from CORE_BRISAVEX_SUBSCRIBE where ENTITYNO = @entityno group by LOCAL_ID having count(*) > 1  order by count(*) desc", New With {.entityno = _ent.entityno})

            ' Example: remote "A" has rows with subno 3, 5 and 9, all with local 12. Row 3 is kept
            ' and rows 5 and 9 are deleted. If the rows point at locals 12 and 14, nothing is
            ' deleted.
            For Each ddd In dups
                'We have a non-unique remote_id
                Dim ddquery As New MelreDorQuery(Of Core_Brisavex_Subscribe)(ddx)
                ddquery.AddWhere("ENTITYNO", Me._ent.entityno)
                ddquery.AddWhere("REMOTE_ID", ddd("remote_id"))
                ddquery.AddOrderBy("subno asc")
                ddquery.Run()

                ' Rows arrive in ascending subno order, so the first row seen for each local id is
                ' the oldest.
                Dim names As New Dictionary(Of Integer, Core_Brisavex_Subscribe)
                For Each Dsopdet As Core_Brisavex_Subscribe In ddquery.List
                    If Not names.ContainsKey(Dsopdet.local_id) Then
                        names(Dsopdet.local_id) = Dsopdet
                    End If
                Next
                If names.Count = 1 Then 'Only one name left
                    Dim j As Core_Brisavex_Subscribe = names.Values(0)
                    ddx.runSQL("DELETE FROM CORE_BRISAVEX_SUBSCRIBE WHERE ENTITYNO = @entityno AND remote_id = @remote_id AND SUBNO <> @pk", New With {.entityno = _ent.entityno, .remote_id = j.remote_id, .pk = j.subno})
                End If
                ' Set for every duplicate remote id, even when nothing was deleted.
                dirty = True
            Next

            'Here we can delete the non existant dups.
            For Each ddd In dups2
                'We have a non-unique local_id 
                ddx.runSQL("DELETE FROM CORE_BRISAVEX_SUBSCRIBE WHERE ENTITYNO = @entityno AND local_id = @local_id", New With {.entityno = _ent.entityno, .local_id = ddd("local_id")})
                ' Every row sharing the local id is deleted and none is kept, so that local record
                ' has no link afterwards.
                dirty = True
            Next
        End If

        ' Reloads with no limit so _list and both maps drop the deleted rows, even if the first
        ' Run was limited.
        If dirty Then
            Run(ddx, _ent, _supplierno, 0) 'Reset checksum to show fresh
        End If
    End Sub


    ''' <summary>
    ''' localid must parse as an integer or CInt throws. The row is saved before the cache is
    ''' touched, so a failed save leaves the cache unchanged. Existing map entries for the same keys
    ''' are replaced.
    ''' </summary>
    Sub SetMap(ddx As MelreDorContext, remoteid As String, localid As String)
        SyncLock Me._lock
            Dim p As New Core_Brisavex_Subscribe
            p.setEntity(Me._ent)
            p.local_id = CInt(localid)
            p.remote_id = remoteid
            p.received_datetime = Date.Now
            If Me._supplierno > 0 Then
                p.supplierno = Me._supplierno
            End If
            ddx.Save(p)

            Me._list.Add(p)
            Me._localKeyMap(p.local_id) = p
            Me._remoteKeyMap(p.remote_id) = p
        End SyncLock
    End Sub

    ''' <summary>
    ''' A row found in the database is returned but not added to the cache.
    ''' </summary>
    Function ByLocalID(ddx As MelreDorContext, localid As Integer) As Core_Brisavex_Subscribe
        SyncLock Me._lock
            If Me._localKeyMap.ContainsKey(localid) Then
                Return Me._localKeyMap(localid)
            End If
            If Me.CheckDatabaseWhenNotInCache Then
                'Not in cache - so try to find it in db.
                Return Core_Brisavex_Subscribe.findByLocalID(ddx, Me._ent.entityno, Me._supplierno, localid)
            End If
        End SyncLock
        Return Nothing
    End Function

    Function LocalExists(ddx As MelreDorContext, localid As Integer) As Boolean
        Dim p = Me.ByLocalID(ddx, localid)
        If p Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Function ByRemoteID(ddx As MelreDorContext, remid As String) As Core_Brisavex_Subscribe
        SyncLock Me._lock
            If Me._remoteKeyMap.ContainsKey(remid) Then
                Return Me._remoteKeyMap(remid)
            End If
            If Me.CheckDatabaseWhenNotInCache Then
                'Not in cache - so try to find it in db.
                Return Core_Brisavex_Subscribe.findByRemoteID(ddx, Me._ent.entityno, Me._supplierno, remid)
            End If
        End SyncLock
        Return Nothing
    End Function

    Function RemoteExists(ddx As MelreDorContext, remid As String) As Boolean
        Dim p = Me.ByRemoteID(ddx, remid)
        If p Is Nothing Then
            Return False
        End If
        Return True
    End Function

End Class
End Namespace
