''' <summary>
''' Holds the result of an electricity voucher sale and renders it as receipt text. GetText builds
''' the receipt top to bottom in a fixed order: the header fields, the meter, the customer, BSST
''' tokens, normal tokens, the tariff, debts, fixed costs and then the customer message. AddText
''' formats each labelled line, and stringingroups spaces out token numbers. When CustomerDetails is
''' empty, GetText can fill it from ConfirmedMeter, so calling it may change this object's state.
''' ElecVoucherTypes keeps a few shared label strings.
''' </summary>
Public Class BlueLabelAeon_ElecVoucher
    Public Property ConfirmedMeter As BlueLabelAeon_ConfirmMeter
    Public Property Meter As MeterInfo
    Public Property Tokens As List(Of Token)
    Public Property BSSTTokens As List(Of BSSTToken)
    Public Property Debts As List(Of Debt)
    Public Property FixedCosts As List(Of [Fixed])
    Public Property Utility As String
    Public Property CustMsg As String
    Public Property VatNo As String
    Public Property TransRef As String
    Public Property Tariff As String
    Public Property TariffName As String
    Public Property ReceiptNumber As String
    Public Property DateTime As String
    Public Property TaxInvoiceNumber As String
    Public Property [Operator] As String
    Public Property Processor As String
    Public Property Reprint As String
    Public Property CustomerDetails As BlueLabelAeon_ConfirmMeter.CustomerDetail

    Public Class MeterInfo
        Public Property MeterNum As String
        Public Property Sgc As String
        Public Property Krn As String
        Public Property Ti As String
        Public Property Alg As String
        Public Property Tt As String
    End Class

    Public Class Token
        Public Property Number As String
        Public Property Amount As Decimal
        Public Property Tax As Decimal
        Public Property Units As Decimal
        Public Property Receipt As String
        Public Property UnitType As String
        Public Property [Date] As String
        Public Property TariffName As String
        Public Property Desc As String
        Public Property TariffBlocks As List(Of TariffBlock)
    End Class
    Public Class BSSTToken
        Public Property Number As String
        Public Property Amount As Decimal
        Public Property Units As Decimal
        Public Property UnitType As String
        Public Property Receipt As String
        Public Property ReceiptNumber As String
        Public Property SortOrder As String
        Public Property Desc As String
        Public Property TariffBlocks As List(Of TariffBlock)
    End Class
    Public Class Debt
        Public Property Reason As String
        Public Property Amount As Decimal
        Public Property Receipt As String
        Public Property ReceiptNumber As String
    End Class
    Public Class [Fixed]
        Public Property Reason As String
        Public Property Amount As Decimal
        Public Property Tax As Decimal
        Public Property Receipt As String
        Public Property ReceiptNumber As String
    End Class
    Public Class TariffBlock
        Public Property Amount As Decimal
        Public Property Units As Decimal
        Public Property CostPerUnit As Decimal
    End Class

    ''' <summary>
    ''' Writes "descr: value" only when there is something to show. A Nothing value is skipped. A
    ''' Decimal is formatted with two decimals under the current culture, so 12.5 gives "Amount:
    ''' 12.50". Any other value is skipped when its ToString is empty. Decimal properties are never
    ''' Nothing, so a zero amount still prints as "0.00".
    ''' </summary>
    Private Sub AddText(sb As Text.StringBuilder, descr As String, obval As Object)
        If obval Is Nothing Then Exit Sub

        If obval.GetType Is GetType(Decimal) Then
            Dim td As Decimal = CType(obval, Decimal)
            sb.AppendLine(String.Format("{0}: {1:n2}", descr, td))
        Else
            Dim s As String = obval.ToString
            If String.IsNullOrEmpty(s) Then Exit Sub
            sb.AppendLine(String.Format("{0}: {1}", descr, s))
        End If
    End Sub

    ''' <summary>
    ''' Inserts a space after every groupsof characters and drops the trailing space. countr counts
    ''' the spaces already added, so sb.Length - countr is the number of source characters copied so
    ''' far. For "12345678" with groups of 4, a space follows the 4th and the 8th character, and
    ''' trimming the last one gives "1234 5678". s must be non-empty and groupsof must be positive.
    ''' </summary>
    Private Function stringingroups(s As String, groupsof As Integer) As String
        Dim sb As New Text.StringBuilder
        Dim countr As Integer = 0
        For Each c As Char In s
            sb.Append(c)

            If (sb.Length - countr) Mod groupsof = 0 Then
                sb.Append(" ")
                countr += 1
            End If
        Next

        ' Without this trim, a length that is an exact multiple of the group size would end with a
        ' space.
        If sb(sb.Length - 1) = " " Then sb.Remove(sb.Length - 1, 1)

        Return sb.ToString
    End Function

    Public Function GetText() As String
        Dim sb As New System.Text.StringBuilder

        ' The comparison is an exact, case-sensitive match on the lowercase string "true".
        If Reprint = "true" Then
            sb.AppendLine("REPRINT")
        End If

        AddText(sb, "Utility", Utility)
        AddText(sb, "Vat No", VatNo)
        AddText(sb, "Trans Ref", TransRef)
        AddText(sb, "Tax Invoice Number", TaxInvoiceNumber)
        AddText(sb, "Receipt Number", ReceiptNumber)
        AddText(sb, "Tariff Name", TariffName)

        If Me.Meter IsNot Nothing Then
            With Meter
                AddText(sb, "Meter Num", .MeterNum)
                AddText(sb, "Meter Sgc", .Sgc)
                ' This line is written whenever Meter exists, even when its parts are empty,
                ' unlike the AddText lines above it.
                sb.AppendLine(String.Format("Meter Krn:{0} Ti:{1} Alg:{2} Tt:{3}", .Krn, .Ti, .Alg, .Tt))
            End With
        End If


        ' The details taken from ConfirmedMeter are stored in CustomerDetails. Later calls then
        ' take the first branch below and never reach the Preformatted fallback.
        If CustomerDetails Is Nothing AndAlso ConfirmedMeter IsNot Nothing Then
            ConfirmedMeter.FillEmptyCustomerDetail()
            CustomerDetails = ConfirmedMeter.CustomerDetails
        End If

        If CustomerDetails IsNot Nothing Then
            AddText(sb, "Name", CustomerDetails.Name)
            AddText(sb, "Address", CustomerDetails.Address)
            AddText(sb, "StandNumber", CustomerDetails.StandNumber)
            AddText(sb, "Area", CustomerDetails.Area)
        ElseIf ConfirmedMeter IsNot Nothing Then
            If ConfirmedMeter.Preformatted IsNot Nothing Then
                sb.AppendLine("Customer:")
                For Each s As String In ConfirmedMeter.Preformatted
                    sb.AppendLine(s)
                Next
            End If
        End If

        ' BSST tokens are printed before normal tokens. Each block starts with a dashed separator
        ' and shows the token number in groups of four.
        If Me.BSSTTokens IsNot Nothing Then
            For Each t In Me.BSSTTokens
                sb.AppendLine("------------------------")
                sb.AppendLine(t.Desc)
                sb.AppendLine("TOKEN")
                sb.AppendLine(stringingroups(t.Number, 4))
                sb.AppendLine()
                AddText(sb, "Amount", t.Amount)
                AddText(sb, "Units", t.Units)
                AddText(sb, "Unit Type", t.UnitType)
                AddText(sb, "Receipt", t.Receipt)
                AddText(sb, "Receipt Number", t.ReceiptNumber)

                If t.TariffBlocks IsNot Nothing Then
                    sb.AppendLine()
                    For Each tb In t.TariffBlocks
                        ' Uses the default Decimal formatting rather than the n2 format of
                        ' AddText, so the values appear with whatever scale they were stored with.
                        sb.AppendLine(String.Format("{0} Units @ {1} c/unit = {2}", tb.Units, tb.CostPerUnit, tb.Amount))
                    Next
                End If
            Next
        End If

        If Me.Tokens IsNot Nothing Then
            For Each t In Me.Tokens
                sb.AppendLine("------------------------")
                sb.AppendLine(t.Desc)
                sb.AppendLine("TOKEN")
                sb.AppendLine(stringingroups(t.Number, 4))
                sb.AppendLine()
                ' Amount, Tax and Units always print because they are Decimals. Unlike BSST
                ' tokens, normal tokens show Tax and TariffName but not ReceiptNumber.
                AddText(sb, "Amount", t.Amount)
                AddText(sb, "Tax", t.Tax)
                AddText(sb, "Units", t.Units)
                AddText(sb, "Unit Type", t.UnitType)
                AddText(sb, "Receipt", t.Receipt)
                AddText(sb, "Tariff Name", t.TariffName)

                If t.TariffBlocks IsNot Nothing Then
                    sb.AppendLine()
                    For Each tb In t.TariffBlocks
                        sb.AppendLine(String.Format("{0} Units @ {1} c/unit = {2}", tb.Units, tb.CostPerUnit, tb.Amount))
                    Next
                End If
            Next
        End If

        ' Printed after all tokens and only when non-empty, separate from the Tariff Name line in
        ' the header.
        AddText(sb, "Tariff", Me.Tariff)

        If Me.Debts IsNot Nothing Then
            For Each t In Me.Debts
                sb.AppendLine("------------------------")
                sb.AppendLine("DEBT")
                AddText(sb, "Reason", t.Reason)
                AddText(sb, "Amount", t.Amount)
                AddText(sb, "Receipt", t.Receipt)
                AddText(sb, "ReceiptNumber", t.ReceiptNumber)
            Next t
        End If

        If Me.FixedCosts IsNot Nothing Then
            For Each t In Me.FixedCosts
                sb.AppendLine("------------------------")
                sb.AppendLine("FIXED COST")
                AddText(sb, "Reason", t.Reason)
                AddText(sb, "Amount", t.Amount)
                AddText(sb, "Tax", t.Tax)
                AddText(sb, "Receipt", t.Receipt)
                AddText(sb, "ReceiptNumber", t.ReceiptNumber)
            Next t
        End If

        sb.AppendLine("------------------------")
        ' Written even when CustMsg is Nothing, in which case only an empty line follows the final
        ' separator.
        sb.AppendLine(Me.CustMsg)

        Return sb.ToString
    End Function

End Class

''' <summary>
''' Each label is a shared, settable property, so a change made anywhere applies to every user for
''' the rest of the process.
''' </summary>
Public Class ElecVoucherTypes
    Public Shared Property DefaultToken As String = "Token"
    Public Shared Property FreeBasic As String = "FBE"
    Public Shared Property Update As String = "Update"
    Public Shared Property Trial As String = "Trial"
End Class
