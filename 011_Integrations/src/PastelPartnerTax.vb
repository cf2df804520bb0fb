Imports melredor

''' <summary>
''' Maps the Pastel tax types (file ACCTAX: code, description, rate) to the local output VAT type of
''' the same rate, so the document importers can set each line's VAT type; a code with no local
''' rate gets no mapping and those lines fall back to NormalOutput.
''' </summary>
Public Class PastelPartnerTax
    Inherits PastelPartnerBase

    Public Overrides Property Name As String = "Tax"

    Public NotInheritable Class ACCTAX
        Public Code As Integer
        Public Description As String
        Public Percentage As Decimal
    End Class

    Private Sub Import(ddx As MelreDorContext, bits() As String)
        Dim t As New ACCTAX
        PastelPartner.FillStruct(bits, t)
        If t.Code <= 0 OrElse hasLocalID(Of Common.C_Vattable)(CStr(t.Code)) Then Return
        Dim vatno = Common.C_Vattable.ForRateOutput(ddx, t.Percentage)
        If vatno.HasValue Then setMapping(Of Common.C_Vattable)(CStr(t.Code), vatno.Value)
    End Sub

    Public Overrides Sub Run(ddx As MelreDorContext)
        Deliver("ACCTAX", Sub(ByRef bits() As String) Import(ddx, bits), True, True)
    End Sub
End Class
