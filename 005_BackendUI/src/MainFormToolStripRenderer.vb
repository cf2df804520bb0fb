' Draws tool strips with square corners, a vertical two-colour gradient background and thin lines
' along the top and bottom edges. Colours are parsed from HTML hex strings on every paint.
Imports System.Windows.Forms
Imports System.Drawing

Public Class MainFormToolStripRenderer
    Inherits ToolStripProfessionalRenderer

    Public Sub New()
        Me.RoundedEdges = False
    End Sub

    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)

        ' The base border is painted first so that the custom lines drawn afterwards sit on top of
        ' it.
        MyBase.OnRenderToolStripBorder(e)

        Dim g As Graphics = e.Graphics
        Dim topPen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.ColorTranslator.FromHtml("#DCD9C9"), 1)
        g.DrawLine(topPen, New Point(0, 0), New Point(e.ToolStrip.Width, 0))
        topPen.Dispose()

        ' This is the last pixel row: a strip 25 pixels high has rows 0 through 24.
        Dim height As Integer = e.ToolStrip.Height - 1

        Dim bottomPen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.ColorTranslator.FromHtml("#CDCABC"), 1)
        g.DrawLine(bottomPen, New Point(0, height), New Point(e.ToolStrip.Width, height))
        bottomPen.Dispose()

    End Sub

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)

        Dim stopColor1 As System.Drawing.Color = ColorTranslator.FromHtml("#FBF8E6")
        Dim stopColor2 As System.Drawing.Color = ColorTranslator.FromHtml("#ECE9D8")
        Dim myBrush As Drawing2D.LinearGradientBrush

        ' The gradient spans from y 0 to the painted area's height, and the base background is not
        ' drawn.
        myBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, e.AffectedBounds.Height), stopColor1, stopColor2)
        e.Graphics.FillRectangle(myBrush, e.AffectedBounds)
        myBrush.Dispose()

    End Sub
End Class
