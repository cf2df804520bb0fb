' Finds the grid report default for a form, preferring a row for the given employee over one for
' the given security group, and exposes the description of a row's security group.
Namespace Common
Public Class C_Gridreport_Default
    Inherits melredor.DD.Common.C_Gridreport_Default

    Public Shared Function Find(ddx As MelreDorContext, formname As String, fempno As Integer, secgroupno As Integer) As C_Gridreport_Default
        Dim qry As New MelreDorQuery(Of C_Gridreport_Default)(ddx)
        qry.AddWhere("formname", formname)
        qry.Run()

        If qry.List.Count = 0 Then Return Nothing

        ' First, look at matching employee numbers
        For Each r In qry.List
            ' An employee match always wins over a group match; a row with no employee number
            ' never matches in this loop.
            If r.empno = fempno Then Return r
        Next

        ' Next look at security group 

        For Each r In qry.List
            If r.secgroupno = secgroupno Then Return r
        Next

        Return Nothing
    End Function

    Public ReadOnly Property SecurityGroupName As String
        Get
            ' With no group number this returns Nothing without loading the group.
            If Me.secgroupno.HasValue Then
                Me.loadSecgroup(False, False)
                Return Secgroup.description
            End If
            Return Nothing
        End Get
    End Property
End Class
End Namespace
