''' <summary>
''' Shows a progress window with a headline label and a detail label, owned by a parent form that
''' defaults to the main form. Showing and closing are run on the main form's thread when called
''' from another thread.
''' </summary>
Public Class LoadingForm

    Sub setStatus(ByVal s As String)
        lblSmallStatus.Text = s
        ' DoEvents lets the label repaint while the caller keeps the UI thread busy, but it can
        ' also run other queued events.
        Application.DoEvents()
    End Sub
    Sub InitAndShow(ByVal BigStatus As String, Optional ByVal Status As String = "", Optional ByVal parentform As Form = Nothing)
        If parentform Is Nothing Then parentform = My.Forms.MainForm
        ' Testing the m_MainForm field first avoids creating a main form just to ask
        ' InvokeRequired.
        If Not My.Forms.m_MainForm Is Nothing AndAlso My.Forms.MainForm.InvokeRequired Then
            My.Forms.MainForm.Invoke(Sub()
                                         Me.Show(parentform)
                                         setBigStatus(BigStatus)
                                         setStatus(Status)
                                     End Sub)
        Else
            ' The labels are still set when no usable parent exists, even though the form is not
            ' shown.
            If parentform IsNot Nothing AndAlso Not parentform.IsDisposed Then Me.Show(parentform)
            setBigStatus(BigStatus)
            setStatus(Status)
        End If
    End Sub
    ''' <summary>
    ''' Shadows, not Overrides, so this marshalling applies only when called through a LoadingForm
    ''' reference.
    ''' </summary>
    Public Shadows Sub Close()
        If Not My.Forms.m_MainForm Is Nothing AndAlso My.Forms.MainForm.InvokeRequired Then
            My.Forms.MainForm.Invoke(Sub()
                                         MyBase.Close()
                                     End Sub)
        Else
            MyBase.Close()
        End If
    End Sub

    Public Sub setStatusPerc(ByVal pos As Long, ByVal total As Long, Optional ByVal Pre As String = "")

        ' A zero total returns early and keeps the previous text.
        If total = 0 Then Exit Sub
        Try
            ' Rounds the floating-point ratio, so pos 1 and total 3 give 33.
            Dim perc As Integer = (pos / total) * 100
            Dim s As String = String.Format("{2}% : {0} of {1}", pos, total, perc)
            If Not String.IsNullOrEmpty(Pre) Then s = Pre & " " & s
            setStatus(s)
        Catch ex As Exception

        End Try
        
       
    End Sub

    Private Sub setBigStatus(ByVal s As String)
        lblBigStatus.Text = s
        Application.DoEvents()
    End Sub

    Dim _prev_perc As Integer = -999

End Class
