' Extends the base link with computed totals and descriptions. Gross profit is sales minus cost of
' sales, so 500 and 320 give 180.
Namespace GL
Public Class Gl_Sales_Cos_Link
    Inherits DD.GL.Gl_Sales_Cos_Link

    Public Property SalesTotal As Decimal
    Public Property CosTotal As Decimal
    Public Property SalesDescription As String
    Public Property CosDescription As String

    Public ReadOnly Property GrossProfit As Decimal
        Get
            Return SalesTotal - CosTotal
        End Get
    End Property
End Class

End Namespace
