Imports System.ComponentModel

''' <summary>
''' A round light: green when TrueFalse is True, red when False. TrueFalse is bindable, e.g. to
''' ServerLicense.Valid.
''' </summary>
Public Class StopLight
    Inherits Control

    Private _trueFalse As Boolean = False

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw Or
                 ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.UserPaint, True)
    End Sub

    <Bindable(True), DefaultValue(False)>
    Public Property TrueFalse As Boolean
        Get
            Return _trueFalse
        End Get
        Set(ByVal value As Boolean)
            If _trueFalse = value Then Return
            _trueFalse = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim d As Integer = Math.Min(ClientSize.Width, ClientSize.Height) - 2
        If d <= 0 Then Return
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim r As New Rectangle((ClientSize.Width - d) \ 2, (ClientSize.Height - d) \ 2, d, d)
        Using b As New SolidBrush(If(_trueFalse, Color.LimeGreen, Color.Red))
            e.Graphics.FillEllipse(b, r)
        End Using
        e.Graphics.DrawEllipse(Pens.DimGray, r)
    End Sub
End Class
