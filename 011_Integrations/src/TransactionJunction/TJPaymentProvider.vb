' Sends card purchases and refunds through TransactionJunctionAPIClient, reports each outcome to
' the caller through events, and records every attempt as a Core_Link_Assoc row with its request
' and response payloads. The constructor reads the connection settings from config and resolves
' CoreLink, which every log method needs. RequestPayment builds one CardRequest, picks Purchase or
' Refund by the sign of the amount, then logs the result and raises Accepted or Denied. On a
' timeout it logs the attempt and calls Reverse, which cancels the request by its reference. The
' Set methods later attach a local document number to every row sharing the caller's unique
' reference.
Imports csharpworkarounds
Imports AppCore
Imports melredor
Imports melredor.App
Namespace TransactionJunction

    Public Class TJPaymentProvider

        Public Property TimeOutSeconds As Integer = 60
        Private client As New TransactionJunctionAPIClient
        Property CoreLink As Core_Link_Main

        Sub New(ddx As MelreDorContext)

            ' Replaces the default of 60 with the configured value, which is also passed to the
            ' client below.
            TimeOutSeconds = ddx.Config.getConfigInt("transactionjunction.timeout_seconds")

            client.TerminalID = ddx.Config.getConfigStr("transactionjunction.terminalid", True)
            client.MerchantID = ddx.Config.getConfigStr("transactionjunction.merchantid", True)
            client.Host = ddx.Config.getConfigStr("transactionjunction.host", True)
            client.Port = ddx.Config.getConfigInt("transactionjunction.port")
            client.HTTPS = ddx.Config.getConfigBool("transactionjunction.is_https", True)
            client.TimeOutSeconds = TimeOutSeconds

            ' Resolves the link record that supplies the entity type for every log row, so logging
            ' depends on this lookup having succeeded.
            CoreLink = Core_Link_Main.ByNameAndTag(ddx, Core_Link_Main.Tag_TransactionJunction, Core_Link_Main.Tag_TransactionJunction)

        End Sub

        Sub SetInvoice(ddx As MelreDorContext, myuniqueref As String, invoiceno As Integer)
            ' Updates every row with this local_ref, which covers the transaction, timeout,
            ' reversal and error rows of one payment, and puts the same number in local_id.
            ddx.runSQL("update Core_Link_Assoc SET local_invoiceno = @invoiceno,local_id = @invoiceno WHERE local_ref = @myuniqueref", New With {.myuniqueref = myuniqueref, .invoiceno = invoiceno})
        End Sub

        Sub SetCreditNote(ddx As MelreDorContext, myuniqueref As String, creditnoteno As Integer)
            ddx.runSQL("update Core_Link_Assoc SET local_creditnote = @creditnoteno,local_id = @creditnoteno WHERE local_ref = @myuniqueref", New With {.myuniqueref = myuniqueref, .creditnoteno = creditnoteno})
        End Sub

        Sub SetCustomerPayment(ddx As MelreDorContext, myuniqueref As String, dbpaymentno As Integer)
            ddx.runSQL("update Core_Link_Assoc SET local_dbpaymentno = @dbpaymentno,local_id = @dbpaymentno WHERE local_ref = @myuniqueref", New With {.myuniqueref = myuniqueref, .dbpaymentno = dbpaymentno})
        End Sub

        ''' <summary>
        ''' Saves the association row first and its payload second, with remote_ref shaped as code
        ''' and text, so a response code of 00 gives a value starting with "00:".
        ''' </summary>
        Sub LogTransaction(ddx As MelreDorContext, resp As CardResponse, myuniqueref As String)
            Dim et = CoreLink.GetEntityType(ddx, Core_Link_Entitytype.CARDPURCHASE)
            Dim dd = New Core_Link_Assoc
            dd.Init()
            dd.setEntitytype(et)
            dd.remote_id = resp.UTI
            dd.remote_ref = $"{resp.response_code}:{resp.response_text}"
            dd.local_ref = myuniqueref
            ddx.Save(dd)

            dd.Payload.payload_sent = resp.RawRequest
            dd.Payload.payload_received = resp.RawResponse
            ddx.Save(dd.Payload)
        End Sub

        ''' <summary>
        ''' Reversals are stored under the same CARDPURCHASE entity type, told apart by the
        ''' "REVERSE:" prefix on the reversal's own reference.
        ''' </summary>
        Sub LogTransaction(ddx As MelreDorContext, resp As ReverseResponse, myuniqueref As String)
            Dim et = CoreLink.GetEntityType(ddx, Core_Link_Entitytype.CARDPURCHASE)
            Dim dd = New Core_Link_Assoc
            dd.Init()
            dd.setEntitytype(et)
            dd.remote_id = $"REVERSE:{resp.reference}"
            dd.remote_ref = $"{resp.response_code}:{resp.response_text}"
            dd.local_ref = myuniqueref
            ddx.Save(dd)

            dd.Payload.payload_sent = resp.RawRequest
            dd.Payload.payload_received = resp.RawResponse
            ddx.Save(dd.Payload)
        End Sub

        Sub LogTimeOut(ddx As MelreDorContext, resp As CardRequest, myuniqueref As String)
            Dim et = CoreLink.GetEntityType(ddx, Core_Link_Entitytype.CARDPURCHASE)
            Dim dd = New Core_Link_Assoc
            dd.Init()
            dd.setEntitytype(et)

            If resp.amount > 0 Then
                dd.remote_id = "Purchase:Time Out"
            Else
                dd.remote_id = "Refund:Time Out"
            End If


            dd.local_ref = myuniqueref
            ddx.Save(dd)

            ' A timed-out call has no raw exchange, so the request is serialized as JSON and the
            ' received side is the fixed text "Time Out".
            dd.Payload.payload_sent = DataTransfer.SerializeJson(resp, True, False, True)
            dd.Payload.payload_received = "Time Out"
            ddx.Save(dd.Payload)
        End Sub

        Sub LogTimeOut(ddx As MelreDorContext, resp As ReverseRequest, myuniqueref As String)
            Dim et = CoreLink.GetEntityType(ddx, Core_Link_Entitytype.CARDPURCHASE)
            Dim dd = New Core_Link_Assoc
            dd.Init()
            dd.setEntitytype(et)
            dd.remote_id = "Reverse:Time Out"
            dd.local_ref = myuniqueref
            ddx.Save(dd)

            dd.Payload.payload_sent = DataTransfer.SerializeJson(resp, True, False, True)
            dd.Payload.payload_received = "Time Out"
            ddx.Save(dd.Payload)
        End Sub

        ''' <summary>
        ''' No response code exists here, so the exception's full message stands in for the sent
        ''' payload, next to whatever content the server returned.
        ''' </summary>
        Sub LogError(ddx As MelreDorContext, rex As RestWebException, myuniqueref As String)
            Dim et = CoreLink.GetEntityType(ddx, Core_Link_Entitytype.CARDPURCHASE)
            Dim dd = New Core_Link_Assoc
            dd.Init()
            dd.setEntitytype(et)
            dd.remote_id = "ERROR"
            dd.local_ref = myuniqueref
            ddx.Save(dd)

            dd.Payload.payload_sent = rex.FullMessage
            dd.Payload.payload_received = rex.ResponseContent
            ddx.Save(dd.Payload)
        End Sub

        ''' <summary>
        ''' Raised synchronously from RequestPayment and Reverse, so handlers run before the method
        ''' continues.
        ''' </summary>
        Event TimeOutReached()
        Event ExceptionHappened(ex As Exception)
        Event TimeOutReverseSuccess()
        Event TimeOutReversedFailed(resp As ReverseResponse)
        Public Event Accepted(resp As CardResponse)
        Event Denied(resp As CardResponse)
        Event Done()
        Event Retry()

        Public Sub RequestPayment(ddx As MelreDorContext, amt As Decimal, myuniqueref As String)

            Dim req As New CardRequest
            ' Converts to whole cents by truncation and drops the sign, so 12.349 gives 1234 and
            ' -5.00 gives 500, while the sign still chooses Purchase or Refund below, with zero
            ' going to Refund.
            req.amount = CInt(Math.Abs(Math.Truncate(amt * 100)))
            ' A fresh reference per request, which Reverse passes as original_reference to name
            ' the transaction it cancels.
            req.reference = Utils.UUID()
            req.pos = client.TerminalID
            req.store = client.MerchantID
            req.chain = "SISS"

            Try
                Dim resp As CardResponse
                If amt > 0 Then
                    resp = client.Purchase(req)
                Else
                    resp = client.Refund(req)
                End If

                ' The response is logged before any event is raised, so handlers see it already
                ' recorded.
                LogTransaction(ddx, resp, myuniqueref)

                If resp.response_code = ResponseCodes.OK Then

                    RaiseEvent Accepted(resp)
                Else

                    RaiseEvent Denied(resp)
                End If

            Catch wex As RestWebException

                ' Only a timeout leads to a reversal; other web errors are logged as ERROR and
                ' left alone.
                If wex.Status = Net.WebExceptionStatus.Timeout Then


                    RaiseEvent TimeOutReached()

                    LogTimeOut(ddx, req, myuniqueref)

                    ' Not silent, so the reversal outcome reaches the caller through
                    ' TimeOutReverseSuccess or TimeOutReversedFailed.
                    Reverse(ddx, req, myuniqueref, False)
                Else
                    RaiseEvent ExceptionHappened(wex)
                    LogError(ddx, wex, myuniqueref)
                End If

            Catch ex As Exception

                ' Other exceptions are reported to handlers but nothing is written to the log.
                RaiseEvent ExceptionHappened(ex)


            End Try

            ' Reached after each handled path, so callers can use Done to finish the payment flow.
            RaiseEvent Done()

        End Sub

        ''' <summary>
        ''' Makes up to two attempts, each with a new reference but the same original_reference; any
        ''' response, accepted or not, ends the loop, as does any error other than a first timeout.
        ''' </summary>
        Private Sub Reverse(ddx As MelreDorContext, pur As CardRequest, myuniqueref As String, silent As Boolean)
            For i As Integer = 0 To 1
                Dim req As New ReverseRequest
                req.reference = Utils.UUID()
                req.original_reference = pur.reference
                Try
                    Dim resp = client.Reverse(req)
                    LogTransaction(ddx, resp, myuniqueref)

                    If Not silent Then
                        If resp.response_code = ResponseCodes.OK Then
                            RaiseEvent TimeOutReverseSuccess()
                        Else
                            RaiseEvent TimeOutReversedFailed(resp)
                        End If
                    End If

                    Return

                Catch wex As RestWebException

                    If wex.Status = Net.WebExceptionStatus.Timeout Then
                        ' A first timeout retries; a second one logs a timeout row for the
                        ' original CardRequest, labelled by its amount, and raises no event.
                        If i = 0 Then
                            Continue For
                        Else
                            LogTimeOut(ddx, pur, myuniqueref)
                        End If
                    Else
                        ' ExceptionHappened is raised even when silent is True, because silent
                        ' only covers the reversal result events.
                        RaiseEvent ExceptionHappened(wex)
                        LogError(ddx, wex, myuniqueref)
                    End If

                    Return

                Catch ex As Exception

                    RaiseEvent ExceptionHappened(ex)

                    Return

                End Try

            Next


        End Sub

    End Class

    ''' <summary>
    ''' reference is new for each reversal attempt, while original_reference holds the reference of
    ''' the request being cancelled.
    ''' </summary>
    Public Class ReverseRequest
        Public Property reference As String
        Public Property original_reference As String
    End Class

    Public Class ReverseResponse
        Inherits ResponseBase
        Public Property reference As String
    End Class

    Public Class KVData
        Public Property Key As String
        Public Property Value As String
    End Class

    ''' <summary>
    ''' LogTransaction copies RawRequest and RawResponse into the row's payload and joins
    ''' response_code with response_text into remote_ref.
    ''' </summary>
    Public Class ResponseBase
        Public Property RawRequest As String
        Public Property RawResponse As String
        Public Property response_code As String
        Public Property response_text As String
    End Class

    Public Class ResponseCodes
        ''' <summary>
        ''' Compared with response_code to choose between Accepted and Denied and between the two
        ''' reversal result events.
        ''' </summary>
        Public Shared OK As String = "00"
        Public Shared PartialApproved As String = "10"
        Public Shared INCORRECT_PIN As String = "55"
        Public Shared POSTimedOutOnPromptToCashier As String = "88"
    End Class

    Public Class TransactionTypes
        Public Shared Purchase As String = "10"
        Public Shared Refund As String = "20"
        Public Shared CashBack As String = "60"
        Public Shared Payment As String = "35"
        Public Shared PaymentRefund As String = "45"
    End Class

    Public Class CardRequest
        Public Property tran As String
        Public Property reference As String
        Public Property pos As String
        Public Property store As String
        Public Property chain As String
        ''' <summary>
        ''' Whole cents and never negative as set by RequestPayment, which also leaves tran and cash
        ''' unset.
        ''' </summary>
        Public Property amount As Integer
        Public Property cash As Integer?

    End Class

End Namespace
