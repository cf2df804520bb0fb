' Holds the result of a card transaction from the TransactionJunction integration, with raw
' response fields and derived display values. After the response is populated, Enhance must be
' called with the originating request. It copies BankMID, UTI and SerialId out of the key/value
' data list, mirrors seq into stan, and falls back to the request amount when the response amount
' is zero. The read-only properties then turn the transaction code, response code and minor-unit
' amounts into text and decimals.
Namespace TransactionJunction
Public Class CardResponse
    Inherits Integrations.TransactionJunction.ResponseBase

    Public Property authID As String
    Public Property amount As Integer
    Public Property reference As String
    Public Property pos As String
    Public Property store As String
    Public Property chain As String
    Public Property merchant_id As String
    Public Property tran As String
    Public Property rrn As String
    ''' <summary>
    ''' Starts as an empty list, so Enhance simply finds nothing when no key/value pairs are added.
    ''' </summary>
    Public Property data As New List(Of KVData)
    Public Property card As String
    Public Property card_name As String
    Public Property message As String
    Public Property tip As Integer
    Public Property seq As String
    Public Property sign As Boolean
    Public Property auth_profile As String
    Public Property referral As Integer
    Public Property cash As Integer
    Public Property account_balance As Integer
    Public Property credit_available As Integer
    Public Property transaction_fee As Integer
    Public Property vat As Integer
    Public Property approved As Integer
    Public Property ledger_balance As Integer
    Public Property available_balance As Integer
    Public Property ext_payment As String
    Public Property acc_type As String
    Public Property card_entry As String
    Public Property card_pin As String
    Public Property cryptogram_type As String
    Public Property cryptogram As String
    Public Property apl As String
    Public Property tvr As String
    Public Property aid As String
    Public Property tsi As String
    Public Property cvm_results As String
    Public Property iad As String
    Public Property pin_statement As String
    Public Property receipt As New List(Of ReceiptLine)

    Public Property BankMerchantID As String
    Public Property UTI As String
    Public Property SerialId As String
    Public Property stan As String

    Public Sub Enhance(req As CardRequest)
        ' Every entry is checked without stopping early, so if a key appears more than once the
        ' last matching value is kept.
        For Each kv As KVData In data
            If kv.Key = "BankMID" Then
                BankMerchantID = kv.Value
            End If
            If kv.Key = "UTI" Then
                UTI = kv.Value
            End If
            If kv.Key = "SerialId" Then
                SerialId = kv.Value
            End If
        Next
        stan = seq
        ' Only a zero response amount is replaced, and only by a positive request amount: response
        ' 0 with request 1500 becomes 1500, while response 0 with request 0 stays 0.
        If amount = 0 And req.amount > 0 Then
            amount = req.amount
        End If
    End Sub

    Public ReadOnly Property TransactionTypeNice As String
        Get
            If tran = Integrations.TransactionJunction.TransactionTypes.Purchase Then
                Return "Purchase"
            ElseIf tran = Integrations.TransactionJunction.TransactionTypes.CashBack Then
                Return "Purchase With Cash Back"
            ElseIf tran = Integrations.TransactionJunction.TransactionTypes.Refund Then
                Return "Refund"
            ElseIf tran = Integrations.TransactionJunction.TransactionTypes.Payment Then
                Return "Account Payment"
            ElseIf tran = Integrations.TransactionJunction.TransactionTypes.PaymentRefund Then
                Return "Account Payment Refund"
            End If
            ' Codes that match none of the known types are returned unchanged.
            Return tran
        End Get
    End Property

    Public ReadOnly Property TransactionOutcome As String
        Get
            ' Any code other than OK or PartialApproved is reported as declined, with the raw code
            ' kept as a prefix.
            If response_code = Integrations.TransactionJunction.ResponseCodes.OK Then
                Return String.Format("{0} Approved", response_code)
            ElseIf response_code = Integrations.TransactionJunction.ResponseCodes.PartialApproved Then
                Return String.Format("{0} Partial Approval", response_code)
            Else
                Return String.Format("{0} Declined", response_code)
            End If
        End Get
    End Property

    Public ReadOnly Property AmountMayor As Decimal
        Get
            ' Amounts are held in minor units; converting to Decimal before dividing keeps the
            ' cents, so 1250 becomes 12.50.
            Return CDec(Me.amount) / 100
        End Get
    End Property

    Public ReadOnly Property CashMayor As Decimal?
        Get
            ' Zero cash yields Nothing rather than 0, so callers can tell there was no cash-back
            ' portion; 250 gives 2.5.
            If Me.cash = 0 Then Return Nothing
            Return Me.cash / 100
        End Get
    End Property

    ''' <summary>
    ''' One printable receipt line, keyed by its id.
    ''' </summary>
    Public Class ReceiptLine
        Public Property id As Integer
        Public Property text As String
    End Class
End Class
End Namespace
