''' <summary>
''' Window that shows an exception's full text, including its stack trace.
''' </summary>
Public Class ExceptionForm
    Public Sub New(ex As Exception)
        InitializeComponent()
        Dim stk = ""
        stk += ex.ToString

        fStackTrace.Text = stk
    End Sub

End Class
