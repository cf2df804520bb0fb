' Resolves conversation types by description and creates them on demand. The Email and SMS
' properties get their type numbers through fromName, which matches case-insensitively in a fresh
' context and inserts a new row when nothing matches.
Namespace Customer
Public Class Dbconvtype
    Inherits melredor.DD.Customer.Dbconvtype

    Public Shared ReadOnly Property Email As Long
        Get
            Return Dbconvtype.fromName("email").typeno
        End Get
    End Property
    Public Shared ReadOnly Property SMS As Long
        Get
            Return Dbconvtype.fromName("SMS").typeno
        End Get
    End Property

    Public Shared Function fromName(ByVal descr As String) As Dbconvtype
        If descr Is Nothing Then Return Nothing
        Dim ddx As MelreDorContext = Main.newMelreDorContext()

        Dim ddq As New MelreDorQuery(Of Dbconvtype)(ddx)
        ddq.addWhereStringInsensitive("description", descr)
        ddq.Run()
        ' With no match, a row holding just the description is saved and returned, so a non-null
        ' name never yields Nothing.
        If ddq.List.Count = 0 Then
            Dim dbcon As New Dbconvtype
            dbcon.description = descr
            ddx.BeginSave()
            ddx.Save(dbcon)
            ddx.EndSave()
            Return dbcon
        End If
        Return ddq.List.First

    End Function
End Class
End Namespace
