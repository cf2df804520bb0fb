' Chart data point: a label in Month, an amount, and an optional date and reference for
' per-account series.
Namespace Dashboard
    Public Class KeyValue
        Public Property Month As String
        Public Property Value As Decimal
        Public Property Datum As Date
        Public Property Ref As Object

        Public Sub New()

        End Sub

        Public Sub New(m As String, v As Decimal)
            Me.Month = m
            Me.Value = v
        End Sub

    End Class
End Namespace
