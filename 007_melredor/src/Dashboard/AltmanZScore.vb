' Wraps the Altman Z-score from the accounting measures as a dashboard measure, shown to two
' decimals and graded good above 2.9, warning above 1.23, otherwise bad.
Namespace Dashboard
Public Class AltmanZScore
    Inherits DashboardMeasure

    Public Sub New(accm As GL.AccountingMeasures2)
        MeasureName = "Altman Z-score"
        Dim v = accm.AltmanZScore
        DecValue = v
        Value = String.Format("{0:0.00}", v)
        Target = ">2.9"
        If v > 2.9 Then
            Good = True
            State = DashboardGoodWarningBad.Good
        ElseIf v > 1.23 Then
            Good = True
            State = DashboardGoodWarningBad.Warning
        ElseIf v <= 1.23 Then
            Good = False
            State = DashboardGoodWarningBad.Bad
        End If


    End Sub
   
End Class
End Namespace
