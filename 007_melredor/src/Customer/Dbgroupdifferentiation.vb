Namespace Customer
''' <summary>
''' Customer group differentiation record, arranged in a tree through parentno.
''' </summary>
Public Class Dbgroupdifferentiation
    Inherits melredor.DD.Customer.Dbgroupdifferentiation

    ''' <summary>
    ''' Returns the entry of this description (case-insensitive) under this parent, or saves a new
    ''' one there.
    ''' </summary>
    Public Shared Function forName(ByVal ddx As MelreDorContext, name As String, Optional ByVal parentno As Integer? = Nothing) As Dbgroupdifferentiation
        AssertIsNotNothingOrEmptyString(name)
        Dim q As New MelreDorQuery(Of Dbgroupdifferentiation)(ddx)
        q.addWhereStringInsensitive("description", name)
        q.AddWhere("parentno", parentno)
        q.Run()
        If q.List.Count > 0 Then Return q.List(0)
        Dim z As New Dbgroupdifferentiation With {.description = name, .parentno = parentno}
        ddx.BeginSave(False, False, Nothing, Nothing)
        ddx.Save(z)
        ddx.EndSave(False)
        Return z
    End Function

End Class
End Namespace
