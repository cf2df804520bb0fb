' Stand-in for OFXSharp (outside library, not to be had here): OFXDocumentParser.Import reads an OFX bank
' statement (SGML or XML) into an OFXDocument with its account, balance and transactions.
Imports System.Globalization
Imports System.Text.RegularExpressions

Public Class OFXDocument
    Public Property Currency As String
    Public Property Account As New Account
    Public Property StatementStart As Date
    Public Property StatementEnd As Date
    Public Property LedgerBalance As Decimal
    Public Property Transactions As New List(Of Transaction)
End Class

Public Class Account
    Public Property BankID As String
    Public Property AccountID As String
    Public Property AccountType As String
End Class

Public Class Transaction
    Public Property TransType As String
    Public Property [Date] As Date
    Public Property Amount As Decimal
    Public Property TransactionID As String
    Public Property Name As String
    Public Property Memo As String
    Public Property CheckNum As String
End Class

Public Class OFXDocumentParser

    ''' <summary>
    ''' Parses the statement text; leaf elements may be left unclosed as OFX 1.x SGML allows.
    ''' </summary>
    Public Function Import(ofx As String) As OFXDocument
        Dim start As Integer = ofx.IndexOf("<OFX>", StringComparison.OrdinalIgnoreCase)
        If start < 0 Then Throw New FormatException("Not an OFX document: <OFX> not found")
        Dim body As String = ofx.Substring(start)
        Dim doc As New OFXDocument
        doc.Currency = Value(body, "CURDEF")
        Dim acct As String = Block(body, "BANKACCTFROM")
        If acct Is Nothing Then acct = Block(body, "CCACCTFROM")
        If acct IsNot Nothing Then
            doc.Account.BankID = Value(acct, "BANKID")
            doc.Account.AccountID = Value(acct, "ACCTID")
            doc.Account.AccountType = Value(acct, "ACCTTYPE")
        End If
        Dim list As String = Block(body, "BANKTRANLIST")
        If list IsNot Nothing Then
            doc.StatementStart = ToDate(Value(list, "DTSTART"))
            doc.StatementEnd = ToDate(Value(list, "DTEND"))
        End If
        Dim bal As String = Block(body, "LEDGERBAL")
        If bal IsNot Nothing Then doc.LedgerBalance = ToDecimal(Value(bal, "BALAMT"))
        For Each m As Match In Regex.Matches(body, "<STMTTRN>(.*?)</STMTTRN>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim t As String = m.Groups(1).Value
            doc.Transactions.Add(New Transaction With {
                .TransType = Value(t, "TRNTYPE"),
                .Date = ToDate(Value(t, "DTPOSTED")),
                .Amount = ToDecimal(Value(t, "TRNAMT")),
                .TransactionID = Value(t, "FITID"),
                .Name = Value(t, "NAME"),
                .Memo = Value(t, "MEMO"),
                .CheckNum = Value(t, "CHECKNUM")})
        Next
        Return doc
    End Function

    Private Shared Function Block(text As String, tag As String) As String
        Dim m As Match = Regex.Match(text, "<" & tag & ">(.*?)</" & tag & ">", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    Private Shared Function Value(text As String, tag As String) As String
        Dim m As Match = Regex.Match(text, "<" & tag & ">([^<\r\n]*)", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        Return System.Net.WebUtility.HtmlDecode(m.Groups(1).Value.Trim)
    End Function

    ''' <summary>
    ''' OFX dates are yyyyMMdd with optional HHmmss, fraction and [zone]; the zone is ignored.
    ''' </summary>
    Private Shared Function ToDate(s As String) As Date
        If String.IsNullOrEmpty(s) Then Return Date.MinValue
        Dim digits As String = Regex.Match(s, "^\d+").Value
        If digits.Length >= 14 Then Return Date.ParseExact(digits.Substring(0, 14), "yyyyMMddHHmmss", CultureInfo.InvariantCulture)
        Return Date.ParseExact(digits.Substring(0, 8), "yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function ToDecimal(s As String) As Decimal
        If String.IsNullOrEmpty(s) Then Return 0D
        Return Decimal.Parse(s.Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
    End Function

End Class
