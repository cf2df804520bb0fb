' Lets a stock item's group links be edited as ticks over the full list of groups. GetList loads
' every group and this item's links, then flags the groups that are already linked. SaveList
' compares those flags with the current links: it adds the newly ticked groups, saves, and then
' deletes the unticked ones. GetList or SetList must run first, because SaveList does nothing when
' no list is held.
Namespace Stock
Public Class Stock_Category
    Inherits DD.Stock.Stock_Category
    Implements IDetailObject(Of Stmaster)

    Public Sub setParent(ob As Stmaster) Implements IDetailObject(Of Stmaster).setParent
        Call setStock(ob)
    End Sub

End Class

Public Class propStock_Category
    Inherits MelreDorDetailBindingList(Of melredor.Stock.Stmaster, melredor.Stock.Stock_Category)
    ''' <summary>
    ''' Holds the group list whose _tempSelected flags SaveList reads back.
    ''' </summary>
    Private _list As MelreDorBindingList(Of Stgroups) = Nothing
    Public Sub New(ByVal stm As melredor.Stock.Stmaster)
        MyBase.New("stockno", stm)
    End Sub
    Public Sub SetList(ByVal nl As MelreDorBindingList(Of Stgroups))
        _list = nl
    End Sub

    Public Function GetList(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of Stgroups)
        _list = ddx.All(Of Stgroups)()
        Call Load(ddx)
        Dim pids As List(Of Integer) = GetGroupnoList()
        For Each p As Stgroups In _list
            ' Example: if the item links to groups 3 and 7, only those two groups are flagged
            ' here; the flags on all other groups are left as they were loaded.
            If pids.Contains(p.groupno) Then
                p._tempSelected = True
            End If
        Next
        Return _list
    End Function

    Private Function GetGroupnoList() As List(Of Integer)
        Dim allgroups As New List(Of Integer)
        For Each a As Stock_Category In Me
            allgroups.Add(a.groupno)
        Next
        Return allgroups
    End Function

    Public Sub SaveList(ByVal ddx As MelreDorContext)
        If _list Is Nothing Then Return
        ' The snapshot of linked groups is taken before anything is added. A ticked group 5 that
        ' is not linked goes to toAdd, and an unticked group 3 that is linked goes to rem.
        Dim current As List(Of Integer) = GetGroupnoList()
        Dim [rem] As New List(Of Integer)
        Dim toAdd As New List(Of Integer)
        For Each t As Stgroups In _list
            If t._tempSelected Then
                If Not current.Contains(t.groupno) Then
                    toAdd.Add(t.groupno)
                End If
            Else
                If current.Contains(t.groupno) Then
                    [rem].Add(t.groupno)
                End If
            End If
        Next
        For Each groupno As Integer In toAdd
            Dim oc As New Stock_Category
            Call oc.setStock(_master)
            oc.groupno = groupno
            Call Add(oc)
        Next
        ' New links are saved before the deletions run. For each removed number only the first
        ' link with that group number is deleted, and Exit For stops the scan at that point.
        Call Save(ddx)
        For Each groupno As Integer In [rem]
            For Each pc As Stock_Category In Me
                If pc.groupno = groupno Then
                    DeleteItem(ddx, pc)
                    Exit For
                End If
            Next
        Next
    End Sub
End Class
End Namespace
