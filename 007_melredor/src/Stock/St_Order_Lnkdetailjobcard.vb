Namespace Stock

''' <summary>
''' Allows us to override the setparent of MelreDorCompiled.St_Order_Lnkdetailjobcard so we can link it handle UI refreshes when links are created.
''' </summary>
''' <remarks></remarks>
Public Class St_Order_Lnkdetailjobcard
    Inherits melredor.DD.Stock.St_Order_Lnkdetailjobcard
    Implements IDetailObject(Of St_Order_Detail)

    ''' <summary>
    ''' Attaches the job link to its order line.
    ''' </summary>
    Public Sub setParent(ob As St_Order_Detail) Implements IDetailObject(Of St_Order_Detail).setParent
        setOrderdetail(ob)
    End Sub

End Class


''' <summary>
''' Allows us to override the associate command on the link object to change how linking is handled in the UI (delayed commit, etc).
''' </summary>
''' <remarks></remarks>
Public Class propLinkedJobs
    Inherits MelreDorDetailBindingList(Of St_Order_Detail, St_Order_Lnkdetailjobcard)

    ''' <summary>
    ''' Links are tied to the order line by orderdetailno.
    ''' </summary>
    Sub New(masterob As St_Order_Detail)
        MyBase.New("orderdetailno", masterob, Nothing)
    End Sub

    Public Sub Associate(ddx As MelreDorContext, jobdetailno As Integer)
        ' A job detail with no row gives job number 0 rather than failing.
        Dim jobcardno As Integer = ddx.getSQLvalueInt("SELECT jobno FROM jobdetails WHERE jobdetailno = @jobdetailno", New With {jobdetailno}).GetValueOrDefault

        '' Make sure list is loaded
        Me.Load(ddx)

        '' Check for exsting association, and skip the new aso if it exists
        For Each s As St_Order_Lnkdetailjobcard In Me
            ' The same job and job detail pair is linked only once.
            If s.jobcardno = jobcardno AndAlso s.jobdetailno = jobdetailno Then
                Exit Sub
            End If
        Next

        '' Add new association
        Dim lnk As New St_Order_Lnkdetailjobcard
        lnk.jobcardno = jobcardno
        lnk.jobdetailno = jobdetailno
        lnk.setOrderdetail(Me._master)
        ' Held in the list only; the links are saved when the order line saves.
        Me.Add(lnk)
    End Sub

    Public Function GetJobListDisplayText() As String
        Dim nos As List(Of Integer) = GetJobcardNoList()
        Dim ret As New List(Of String)

        For Each no In nos
            ' Joined without spaces, as in "101,102". A job linked through two job details appears
            ' twice.
            ret.Add(String.Format("{0}", no))
        Next

        Return String.Join(",", ret)
    End Function

    Public Function GetJobcardNoList() As List(Of Integer)
        ' Reloads through the order line's context on every call. Links without a job number are
        ' skipped.
        Me.Load(_master._ddx)

        Dim ret As New List(Of Integer)

        For Each s As St_Order_Lnkdetailjobcard In Me
            If s.jobcardno IsNot Nothing Then ret.Add(s.jobcardno)
        Next

        Return ret
    End Function

    Public Function GetJobcardDetailNoList() As List(Of Integer)
        Me.Load(_master._ddx)

        Dim ret As New List(Of Integer)

        For Each s As St_Order_Lnkdetailjobcard In Me
            If s.jobdetailno IsNot Nothing Then ret.Add(s.jobdetailno)
        Next

        Return ret
    End Function

End Class

End Namespace
