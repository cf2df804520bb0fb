' Adds a get-or-create lookup by description to the generated group-size record.
Namespace Customer
Public Class Dbgroupsize
    Inherits melredor.DD.Customer.Dbgroupsize

    ''' <summary>
    ''' Matches description case-insensitively. With no match it saves a new record in its own save
    ''' batch; otherwise it returns the first match.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, ByVal name As String) As Dbgroupsize
        Dim df As Dbgroupsize
        Dim q As New MelreDorQuery(Of Dbgroupsize)(ddx)
        q.addWhereStringInsensitive("description", name)
        q.Run()
        If q.List.Count = 0 Then
            df = New Dbgroupsize
            df.description = name
            ddx.BeginSave(False, False, Nothing, Nothing)
            ddx.Save(df)
            ddx.EndSave(False)
        Else
            df = q.List.First
        End If
        Return df
    End Function
End Class
End Namespace
