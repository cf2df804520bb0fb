' Holds one price-rounding rule and applies it. A price at or below threshold is rounded to a
' multiple of rounding and then shifted by adjustment. The list of rules is stored as one
' ServiceStack TypeSerializer string under the stock.pricing.rounding.rules configuration key;
' FromSettings reads that string and Save writes it.
Namespace Stock
Public Class PriceRoundingRule

    Public Property threshold As Decimal
    Public Property rounding As Decimal
    Public Property adjustment As Decimal

    Public Sub New()
    End Sub
    Public Sub New(ByVal t As Decimal, ByVal r As Decimal, ByVal a As Decimal)
        threshold = t
        rounding = r
        adjustment = a
    End Sub

    ''' <summary>
    ''' A positive offset rounds up to the next multiple, a negative one rounds down, and zero
    ''' returns d unchanged. rp counts the decimals in the offset's fraction, and the quotient is
    ''' first rounded to rp+1 places so that tiny division residue is not pushed up a whole step by
    ''' Ceiling. E.g. d 12.34 with offset 0.05: rp is 2, and 246.8 becomes 247, giving 12.35; with
    ''' offset -0.05 it becomes 246, giving 12.30.
    ''' </summary>
    Private Function rounder(ByVal d As Decimal, ByVal offset As Decimal) As Decimal
        If offset = 0 Then
            Return d
        End If

        Dim rp As Integer
        Dim decp As Decimal = Math.Abs(offset) - Math.Abs(Math.Truncate(offset))
        If decp = 0 Then
            rp = 1
        Else
            rp = Math.Ceiling(-Math.Log(decp, 10))
        End If

        Dim r As Decimal

        r = d / Math.Abs(offset)
        r = Math.Round(r, rp + 1)
        If (offset > 0) Then
            r = Math.Ceiling(r)
        Else
            r = Math.Floor(r)
        End If
        r = r * Math.Abs(offset)

        Return r
    End Function


    Public Function match(ByVal priceinc As Decimal) As Boolean
        If priceinc <= threshold Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function doround(ByVal priceinc As Decimal) As Decimal

        If Me.match(priceinc) Then
            priceinc = rounder(priceinc, rounding)
            priceinc = priceinc + adjustment
        End If

        Return priceinc
    End Function


    Public Shared Function FromSettings(ByVal ddx As MelreDorContext) As List(Of PriceRoundingRule)

        Dim ts As New ServiceStack.Text.TypeSerializer(Of List(Of PriceRoundingRule))
        Dim rules As New List(Of PriceRoundingRule)

        rules = ts.DeserializeFromString(ddx.Config.getConfigStr("stock.pricing.rounding.rules", True))

        Return rules
    End Function
    Public Shared Sub Save(ByVal ddx As MelreDorContext, ByVal lst As List(Of PriceRoundingRule))
        Dim ts As New ServiceStack.Text.TypeSerializer(Of List(Of PriceRoundingRule))
        Dim str As String = ts.SerializeToString(lst)
        ddx.Config.setConfig("stock.pricing.rounding.rules", str)
    End Sub

End Class
End Namespace
