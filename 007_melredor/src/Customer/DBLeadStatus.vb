Imports MelreDorExtension3


Namespace Customer
''' <summary>
''' Adds a get-or-create lookup by description to the generated lead-status record.
''' </summary>
Public Class Dbleadstatus
    Inherits melredor.DD.Customer.Dbleadstatus

    ''' <summary>
    ''' Returns the first case-insensitive description match. If there is none, it saves a new
    ''' record in a separate save batch and returns that.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, ByVal name As String) As Dbleadstatus
        Dim df As Dbleadstatus
        Dim q As New MelreDorQuery(Of Dbleadstatus)(ddx)
        q.addWhereStringInsensitive("description", name)
        q.Run()
        If q.List.Count = 0 Then
            df = New Dbleadstatus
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
