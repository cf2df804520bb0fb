' Extends the access record for one security object and one group with flag normalisation, extra
' named rights, lookup and SIE export/import. Extra rights start as the AccessRightRegistry
' defaults for the object's name, then stored C_Security_Access_Extra rows with a matching
' extrakey overlay them. ExtraRights is loaded lazily by hasRight and
' Get_Security_Access_ExtraFromRight, and saveExtraRights writes it back. The transport ID
' combines object name and group description, and the transport dictionary carries the stored
' extra rows so an import can rebuild them.
Namespace Common
Public Class C_Security_Access
    Inherits Global.melredor.DD.Common.C_Security_Access
    Implements ITransportable
    Implements ITransportableDictionary

    ''' <summary>
    ''' Nothing means not yet loaded; the lookup methods load it on demand.
    ''' </summary>
    Public ExtraRights As List(Of AccessRight)


    ''' <summary>
    ''' Order matters: implied view and edit are set first, then delete and the rest are cleared.
    ''' With can_view_own True and can_edit False, can_view becomes True and can_delete False. The
    ''' last single-line If clears all three flags when can_view is False.
    ''' </summary>
    Public Sub SanityCheck()

        If can_view_own Then can_view = True
        If can_view_restricted Then can_view = True
        If edit_restricted Then can_edit = True
        If (Not can_edit) Or edit_restricted Then can_delete = False
        If Not can_view Then can_edit = False : can_delete = False : can_create = False

    End Sub

    Public Sub getExtraRights(ddx As MelreDorContext)

        ' The query runs before the group check, and its result is dropped when there is no group.
        Dim extraq As New MelreDorQuery(Of C_Security_Access_Extra)(ddx)
        extraq.AddWhere("secaccessno", secaccessno)
        Dim defauls As List(Of AccessRight)
        extraq.Run()


        ' With no group, an empty list rather than Nothing is stored, so later calls do not
        ' reload.
        If Not secgroupno.HasValue Then
            Me.ExtraRights = New List(Of AccessRight)()
            Return
        End If

        loadSecob(False, False)
        loadSecgroup(False, False)
        ' Registry keys are type full names, so defaults are only found when the object name
        ' matches one; the returned copies can be changed freely.
        defauls = AccessRightRegistry.retrieve(Me.Secob.name)
        For Each ar In defauls
            For Each kv In extraq.List
                ' Stored rows whose key is not registered are ignored.
                If ar.Key = kv.extrakey Then
                    ar.SecAccExtra = kv
                    ar.Granted = kv.granted
                End If
            Next
            ' The system administrator group forces every right to granted, whatever the stored
            ' row says.
            If Me.Secgroup.IsSystemAdministrator Then
                'sysadmin is really cool
                ar.Granted = True
            End If
        Next
        Me.ExtraRights = defauls


    End Sub

    ''' <summary>
    ''' Returns False with no group or an unknown key, and True for administrators without loading
    ''' rights.
    ''' </summary>
    Public Function hasRight(ddx As MelreDorContext, ar As AccessRight) As Boolean
        If secgroupno Is Nothing Then Return False
        loadSecgroup(False, False)
        If Secgroup.IsSystemAdministrator Then
            Return True
        End If
        If Me.ExtraRights Is Nothing Then
            Me.getExtraRights(ddx)
        End If
        For Each r In Me.ExtraRights
            If r.Key = ar.Key Then
                Return r.Granted
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the stored row for a right, creating it on first request. This record is saved
    ''' first, with secob set, so the new row can link to it, and the row then takes the right's
    ''' current grant. Returns Nothing for a null right, no group, or a key not among ExtraRights.
    ''' </summary>
    Public Function Get_Security_Access_ExtraFromRight(ddx As MelreDorContext, secob As C_Security_Object, ar As AccessRight) As C_Security_Access_Extra
        If ar Is Nothing Then Return Nothing
        If secgroupno Is Nothing Then Return Nothing
        loadSecgroup(False, False)
        If Me.ExtraRights Is Nothing Then
            Me.getExtraRights(ddx)
        End If

        For Each r In Me.ExtraRights
            If r.Key = ar.Key Then
                If r.SecAccExtra Is Nothing Then
                    setSecob(secob)
                    ddx.Save(Me)
                    r.SecAccExtra = New C_Security_Access_Extra
                    r.SecAccExtra.setSecaccess(Me)
                    r.SecAccExtra.extrakey = r.Key
                    r.SecAccExtra.granted = r.Granted
                    ddx.Save(r.SecAccExtra)
                End If
                If Not r.SecAccExtra Is Nothing Then
                    Return r.SecAccExtra
                End If
            End If
        Next
        Return Nothing


    End Function


    ''' <summary>
    ''' Creates rows for rights that lack one, copies every Granted onto its row and saves each;
    ''' this record must already be saved for the link to hold.
    ''' </summary>
    Public Sub saveExtraRights(ddx As MelreDorContext)

        If Me.ExtraRights Is Nothing Then Return
        For Each ar In Me.ExtraRights
            If ar.SecAccExtra Is Nothing Then
                ar.SecAccExtra = New C_Security_Access_Extra
                ar.SecAccExtra.setSecaccess(Me)
                ar.SecAccExtra.extrakey = ar.Key
            End If
            ar.SecAccExtra.granted = ar.Granted

            ddx.Save(ar.SecAccExtra)

        Next

    End Sub

    ''' <summary>
    ''' Both links are required before any save.
    ''' </summary>
    Private Sub C_Security_Access_BeforeSave() Handles MyBase.BeforeSave
        If Not secobno.HasValue Then Throw New Exception("secobno required")
        If Not secgroupno.HasValue Then Throw New Exception("secgroupno required")
    End Sub




    ''' <summary>
    ''' can_view_own True with can_edit False gives "View Own | Read Only"; with no matching flag
    ''' the result is an empty string.
    ''' </summary>
    Public ReadOnly Property DescribeLine As String
        Get
            Dim l As New List(Of String)
            If can_view_own Then l.Add("View Own")
            If can_view_restricted Then l.Add("View Restricted")
            If Not can_edit Then l.Add("Read Only")
            Return String.Join(" | ", l.ToArray)
        End Get
    End Property
    'do not cache in the data object.
    Public Shared Function secAccess(ddx As MelreDorContext, _
                                     secobno As Integer, _
                                     secgroupno As Integer) As C_Security_Access
        ' Only found records are cached, so a missing combination queries again on each call; with
        ' several matches the first is used.
        Dim sa As C_Security_Access = Nothing
        If ddx.CacheTryGet(sa, "__security_access", secobno, secgroupno) Then Return sa
        If sa Is Nothing Then
            Dim q As New MelreDorQuery(Of C_Security_Access)(ddx)
            q.AddWhere("secobno", secobno)
            q.AddWhere("secgroupno", secgroupno)
            q.Run()
            If q.List.Count > 0 Then
                sa = q.List(0)
                ddx.CacheSet(sa, "__security_access", secobno, secgroupno)
            End If
        End If
        Return sa
    End Function

    ''' <summary>
    ''' Exports the security access list.
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="fn"></param>
    ''' <param name="secgroupno"></param>
    ''' <remarks></remarks>
    Public Shared Sub ExportList_SIE(ddx As MelreDorContext, fn As String, Optional secgroupno As Integer? = Nothing)
        Dim q As New MelreDorQuery(Of C_Security_Access)(ddx)
        ' Only records with both an object and a group are exported.
        q.AddWhere("secobno", "is not", Nothing)
        If secgroupno.HasValue Then
            q.AddWhere("secgroupno", secgroupno.Value)
        Else
            q.AddWhere("secgroupno", "is not", Nothing)
        End If
        q.Run()
        TransportableHelper.SaveListSIE(Of C_Security_Access)(q.List, fn)
    End Sub
    ''' <summary>
    ''' Imports the security access list.
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="fn"></param>
    Public Shared Sub ImportList_SIE(ddx As MelreDorContext, fn As String)
        Dim l As List(Of C_Security_Access) = TransportableHelper.LoadListSIE(Of C_Security_Access)(ddx, fn, True, "[tid]")
        For Each sa In l


            ' The record is saved before its extra rights so they can link to it.
            ddx.Save(sa)
            sa.saveExtraRights(ddx)

        Next


    End Sub

#Region "ITransportable"
    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' The ID splits into object name and group description; group lookup creates a missing
        ' group.
        Dim sl As List(Of String) = TransportableHelper.CompoundIDParse(id)
        Dim secob As C_Security_Object = C_Security_Object.forName(ddx, sl(0))
        Dim secgroup As C_Security_Group = C_Security_Group.forName(ddx, sl(1))
        Dim r As C_Security_Access = secAccess(ddx, secob.secobno, secgroup.secgroupno)
        If r Is Nothing Then Return Nothing
        Return r.secaccessno
    End Function
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return TransportableHelper.CompoundIDBuild(Secob.name, Secgroup.description)
    End Function


#End Region
#Region "ITransportableDictionary"


    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim d As Dictionary(Of String, Object) = DDbase.TransportDictionary(Me)
        d("[tid]") = Me.TransportID
        d("[secob.name]") = Secob.name
        d("[secgroup.name]") = Secgroup.description


        ' Extra rows are read from the database, not from ExtraRights in memory.
        Dim extraq As New MelreDorQuery(Of C_Security_Access_Extra)(_ddx)
        extraq.AddWhere("secaccessno", secaccessno)
        extraq.Run()

        'enhance dictionary
        Dim extrarights As New List(Of Dictionary(Of String, Object))
        Dim exar As Dictionary(Of String, Object)
        For Each ex In extraq.List
            exar = ex.GetTransportableDictionary
            extrarights.Add(exar)
        Next
        d("[extrarights]") = extrarights

        Return d
    End Function

    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        ' Events stay suspended until the extra rights are merged.
        Me.SuspendPropertyChangeEvent()
        DDbase.BaseLoadFromTransportableDictionary(Of C_Security_Access)(Me, d)

        setSecob(C_Security_Object.forName(_ddx, CType(d("[secob.name]"), String)))
        setSecgroup(C_Security_Group.forName(_ddx, CType(d("[secgroup.name]"), String)))


        'from the dict
        Dim extrs As List(Of Dictionary(Of String, Object)) = Utils.JSONObjectToDictionary(d("[extrarights]"))

        'we pre-define all the rights for a sensible structure.
        'then modify 'in-place'
        getExtraRights(_ddx)
        For Each xd In extrs
            Dim xkey As String = CType(xd("extrakey"), String)
            Dim xgranted As Boolean = CType(xd("granted"), Boolean)
            For Each ar In Me.ExtraRights
                If ar.Key = xkey Then
                    ar.Granted = xgranted
                End If
            Next
        Next
        Me.ResumePropertyChangeEvent()

    End Sub
#End Region


End Class

End Namespace
