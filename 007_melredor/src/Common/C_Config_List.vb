Namespace Common
Public Class C_Config_List
    Inherits melredor.DD.Common.C_Config_List

    ''' <summary>
    ''' Call on a new row before its first save, so it gets a fresh UUID as its id.
    ''' </summary>
    Public Sub Init()
        'Make the primary polycode of derived classes
        id = AppCore.Utils.UUID
    End Sub

End Class


Public Class ConfigSettingList
    Inherits MelreDorBindingList(Of C_Config_List)

    Public Property Tag As String

    Public Sub New(t As String)
        ' Stored lower-case and trimmed. Rows must carry the tag in the same form for Retrieve to
        ' find them.
        Tag = t.ToLowerInvariant.Trim
    End Sub

    Public Sub Retrieve(ddx As MelreDorContext)
        Dim l = ddx.AllWhereProp(Of C_Config_List)("tag", Tag)
        ReplaceList(l)
    End Sub

    Public Function AddUpdate(ByVal ddx As MelreDorContext, ByVal name As String, ByVal payload As String) As C_Config_List
        'get existing one with id if exists, else create new..


        Dim x As C_Config_List = Nothing
        ' The name match is exact and case-sensitive and searches only the list in memory. Call
        ' Retrieve first, or a duplicate row is inserted.
        For Each u In Me 'first check if it exista in the list.. else getsqlarray then save nicely / replace..
            If u.name = name Then x = u
        Next

        If x Is Nothing Then
            x = New C_Config_List
            x.Init()
            x.name = name
            x.tag = Tag
            ' The new row's id is already assigned, so it is flagged for insert explicitly.
            x.__forceInsert = True
            Me.Add(x)
        End If
        x.payload = payload
        ddx.Save(x)
        Return x 'just making sure we can use this object with its id in future
    End Function
End Class
End Namespace
