' Adds group lookups and the rule that decides a group's access to an object. forName finds a
' group by description, ignoring case, and creates and saves one when none exists.
' getSecurityAccess returns an all-rights record for administrators, otherwise the stored record,
' otherwise an unsaved record with all rights or none, depending on is_allow_by_default.
Namespace Common
Public Class C_Security_Group
    Inherits Global.melredor.DD.Common.C_Security_Group

    Public Shared Function InUse(ddx As MelreDorContext) As MelreDorBindingList(Of C_Security_Group)

        Dim q As New MelreDorQuery(Of C_Security_Group)(ddx)
        q._advanced_mode = True
        ' Keeps only groups referenced by at least one employee.
        q.AddCustomWhere("secgroupno IN (select distinct SECURITYGROUPNO from EMPLOYEES order by SECURITYGROUPNO asc)")
        q.Run()
        Return q.List


    End Function

    Public Shared Function forName(ddx As MelreDorContext, name As String) As C_Security_Group

        Dim obs As C_Security_Group
        Dim dq As New MelreDorQuery(Of C_Security_Group)(ddx)
        dq.addWhereStringInsensitive("DESCRIPTION", name)
        dq.Run()
        If dq.List.Count = 0 Then
            obs = New C_Security_Group()
            obs.description = name
            ' The new group is saved inside its own save bracket.
            ddx.BeginSave(False, False, Nothing, Nothing)
            ddx.Save(obs)
            ddx.EndSave(False)
        Else
            obs = dq.List.First
        End If
        Return obs


    End Function

    Public ReadOnly Property IsSystemAdministrator As Boolean
        Get

            If String.IsNullOrEmpty(Me.description) Then
                Return False
            End If


            ' " system administrator " with is_allow_by_default True counts; the same name with
            ' the flag False does not.
            If Me.description.ToLowerInvariant.Trim = "System Administrator".ToLowerInvariant And Me.is_allow_by_default = True Then
                Return True
            End If

            Return False


        End Get
    End Property

    Public Function getSecurityAccess(ddx As MelreDorContext, obsig As String) As C_Security_Access

        'gets the DEFAULT (based on employeegroup) security access for the given object.
        Dim secob As C_Security_Object = C_Security_Object.forName(ddx, obsig)
        ' Both fallback records are unsaved and are linked to this object and group.
        Dim sysadmin_ok As New C_Security_Access()
        sysadmin_ok.can_create = True
        sysadmin_ok.can_edit = True
        sysadmin_ok.can_view = True
        sysadmin_ok.can_delete = True

        sysadmin_ok.setSecob(secob)

        Dim sa As C_Security_Access
        Dim defacc As New C_Security_Access()
        defacc.can_create = False
        defacc.can_edit = False
        defacc.can_view = False
        defacc.can_delete = False
        defacc.setSecob(secob)

        sysadmin_ok.setSecgroup(Me)
        defacc.setSecgroup(Me)

        ' Administrators get the all-true record even when a stored record exists.
        If IsSystemAdministrator Then

            Return sysadmin_ok

        End If

        If secob Is Nothing Then
            sa = Nothing
        Else
            sa = C_Security_Access.secAccess(ddx, secob.secobno, Me.secgroupno)
        End If
        ' Without a stored record, is_allow_by_default grants all four flags, otherwise none.
        If sa Is Nothing Then
            If Me.is_allow_by_default Then
                sa = sysadmin_ok
            Else
                sa = defacc
            End If
        End If
        Return sa

    End Function

End Class

End Namespace
