' Adds a lookup that returns every text template with exactly the given tag, possibly an empty
' list.
Namespace Common
Public Class C_Text_Template
    Inherits melredor.DD.Common.C_Text_Template

    Public Shared Function forTag(ddx As MelreDorContext, tag As String) As MelreDorBindingList(Of C_Text_Template)
        Dim q As New MelreDorQuery(Of C_Text_Template)(ddx)
        q.AddWhere("tag", tag)
        q.Run()
        Return q.List
    End Function

End Class
End Namespace
