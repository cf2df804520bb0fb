' Holds the one-letter codes for monthly and weekly intervals.
Namespace Invoice
    Public Class IntervalTypes
        Public Shared Property Monthly As String = "M"
        Public Shared Property Weekly As String = "W"
    End Class
End Namespace
