' Sells prepaid electricity tokens by exchanging XML requests with a remote vending service
' through the inherited PerformCommunication, and plugs that sale into invoice processing. The
' constructor loads connection settings and builds a reference that stays fixed for the instance.
' AuthAndConfirmMeter opens a session for a meter and amount and keeps the returned SessionId and
' the confirmation in instance state. GetElectricityVoucher and the reprint call then send that
' SessionId and attach the remembered confirmation to their result. InvoiceProcess runs confirm
' and then voucher for each matching line between Connect and Disconnect, so the instance carries
' one session's state at a time.
Imports melredor
Imports melredor.App
Imports melredor.Invoice

Public Class BlueLabelAeon_Electricity
    Inherits BlueLabelAeon1
    Implements InvoiceHook

    ''' <summary>
    ''' Holds the last confirmation from AuthAndConfirmMeter. The voucher and reprint calls copy its
    ''' data into their results, so the token carries the customer details.
    ''' </summary>
    Protected SessionConfirmedMeter As BlueLabelAeon_Response(Of BlueLabelAeon_ConfirmMeter)
    ''' <summary>
    ''' Marks an invoice line as an electricity sale. Lines whose external_entityno equals its
    ''' entityno are validated, processed and linked in subscription records.
    ''' </summary>
    Public entity As Core_Brisavex_Entitytype

    Public Sub New(ddx As MelreDorContext)
        entity = Core_Brisavex_Entitytype.BlueLabelAeon1Transaction_Electricity(ddx)
        IPAddress = ddx.Config.getConfigStr("integrate.BlueLabelAeon.IPAddress", True)
        IPPort = ddx.Config.getConfigInt("integrate.BlueLabelAeon.IPPort")
        DeviceID = ddx.Config.getConfigStr("integrate.BlueLabelAeon.DeviceID", True)
        DeviceSerial = ddx.Config.getConfigStr("integrate.BlueLabelAeon.DeviceSerial", True)
        UserPin = ddx.Config.getConfigStr("integrate.BlueLabelAeon.UserPin", True)
        Try
            ' Built once and reused in every request from this instance. For example, user 12 on
            ' machine 3 gives "E12_C3_DT" followed by the timestamp text, with all spaces removed.
            ' If any part fails to build, the reference falls back to "E".
            SIReference = String.Format("E{0}_C{1}_DT{2}", ddx.ActiveUserNo, ddx.Application.machineno, AppCore.Utils.datetime2string(Date.Now)).Replace(" ", "")
        Catch ex As Exception
            SIReference = "E"
        End Try
    End Sub


    ''' <summary>
    ''' Replaces the connection settings loaded from configuration with fixed ones; the reference
    ''' built in the constructor is kept.
    ''' </summary>
    Public Sub TestModeElectricity()
        IPAddress = "196.26.170.3"
        IPPort = 7893
        DeviceID = "YOUR_DEVICE_ID"
        DeviceSerial = "YOUR_DEVICE_SERIAL"
        UserPin = "YOUR_USER_PIN"
    End Sub

    Public Function AuthAndConfirmMeter(MeterNum As String, amount As Decimal) As BlueLabelAeon_Response(Of BlueLabelAeon_ConfirmMeter)
        Dim Req As New BlueLabelAeon_ConfirmMeter_Request
        Req.MeterNumber = MeterNum
        Req.Amount = amount
        Return AuthAndConfirmMeter(Req)
    End Function

    ''' <summary>
    ''' No SessionId element is sent here, because the ConfirmMeter request itself starts the
    ''' session. Its SessionId is then used by the voucher and reprint calls.
    ''' </summary>
    Public Function AuthAndConfirmMeter(Req As BlueLabelAeon_ConfirmMeter_Request) As BlueLabelAeon_Response(Of BlueLabelAeon_ConfirmMeter)
        '<request>
        '<EventType>ConfirmMeter</EventType>
        '<event> 
        '<DeviceId></DeviceId>
        '<DeviceSer></DeviceSer>
        '<UserPin></UserPin>
        '<Reference></Reference>
        '<MeterNum></MeterNum>
        '<Amount></Amount>
        '</event>
        '</request>

        Dim r As XNamespace = XNamespace.Get("")
        Dim RootName As XName = r.GetName("request")

        Dim EventTypeName As XName = r.GetName("EventType")
        Dim EventName As XName = r.GetName("event")

        Dim DeviceIDName As XName = r.GetName("DeviceId")
        Dim DeviceSerName As XName = r.GetName("DeviceSer")
        Dim UserPinName As XName = r.GetName("UserPin")

        Dim ReferenceName As XName = r.GetName("Reference")
        Dim MeterNumName As XName = r.GetName("MeterNum")
        Dim AmountName As XName = r.GetName("Amount")

        Dim root As New XElement(RootName)
        root.Add(New XElement(EventTypeName, "ConfirmMeter"))
        ' XElement writes the decimal amount in invariant form, so 100.5 is sent as "100.5"
        ' whatever the machine culture.
        root.Add(New XElement(EventName,
                              New XElement(DeviceIDName, DeviceID),
                              New XElement(DeviceSerName, DeviceSerial),
                              New XElement(UserPinName, UserPin),
                              New XElement(ReferenceName, SIReference),
                              New XElement(MeterNumName, Req.MeterNumber),
                              New XElement(AmountName, Req.Amount)))


        Dim resp As XElement = PerformCommunication(root)
        Dim s As New BlueLabelAeon_Response(Of BlueLabelAeon_ConfirmMeter)
        Dim x As New Xml.Serialization.XmlSerializer(s.GetType)
        ' The wrapper's XmlRoot maps the <response> element, and its data element is read as the
        ' confirmation type. A reply that does not match that shape makes Deserialize throw
        ' InvalidOperationException.
        s = x.Deserialize(resp.CreateReader)
        s.RawPayload = resp.ToString
        ' Both the session and the confirmation are overwritten on every call, so a later voucher
        ' request pairs with the most recent meter confirmed on this instance.
        SessionId = s.SessionId
        SessionConfirmedMeter = s
        Return s
    End Function

    ''' <summary>
    ''' Opens a session with TransType GetVoucher and keeps only its SessionId. If the reply has no
    ''' SessionId child, Element returns Nothing and reading Value throws NullReferenceException.
    ''' </summary>
    Public Sub Authenticate()
        '    
        '<request>
        '<EventType>Authentication</EventType>
        '<event>
        '<UserPin></UserPin>
        '<DeviceId></DeviceId> 
        '<DeviceSer></DeviceSer>
        '<TransType></TransType>
        '<Reference></Reference>
        '</event>
        '</request>

        Dim r As XNamespace = XNamespace.Get("")
        Dim RootName As XName = r.GetName("request")

        Dim EventTypeName As XName = r.GetName("EventType")
        Dim EventName As XName = r.GetName("event")

        Dim UserPinName As XName = r.GetName("UserPin")
        Dim DeviceIDName As XName = r.GetName("DeviceId")
        Dim DeviceSerName As XName = r.GetName("DeviceSer")
        Dim TransTypeName As XName = r.GetName("TransType")
        Dim ReferenceName As XName = r.GetName("Reference")

        Dim root As New XElement(RootName)
        root.Add(New XElement(EventTypeName, "Authentication"))
        root.Add(New XElement(EventName,
                              New XElement(UserPinName, UserPin),
                              New XElement(DeviceIDName, DeviceID),
                              New XElement(DeviceSerName, DeviceSerial),
                              New XElement(TransTypeName, "GetVoucher"),
                              New XElement(ReferenceName, SIReference)))

        Dim resp As XElement = PerformCommunication(root)
        SessionId = resp.Element("SessionId").Value
    End Sub


    ''' <summary>
    ''' Needs a SessionId from an earlier call on this instance and the TransRef returned by the
    ''' matching confirmation. The reply is deserialized the same way as the confirmation, and its
    ''' raw XML is kept for storage.
    ''' </summary>
    Public Function GetElectricityVoucher(TransRef As String) As BlueLabelAeon_Response(Of BlueLabelAeon_ElecVoucher)
        '<request>
        '<SessionId></SessionId>
        '<EventType>GetVoucher</EventType>
        '<event>
        '<Type>Token</Type>
        '<TransRef></TransRef> 
        '<Reference></Reference>
        '</event>
        '</request>

        Dim r As XNamespace = XNamespace.Get("")
        Dim RootName As XName = r.GetName("request")

        Dim SessionIdName As XName = r.GetName("SessionId")
        Dim EventTypeName As XName = r.GetName("EventType")
        Dim EventName As XName = r.GetName("event")

        Dim TypeName As XName = r.GetName("Type")
        Dim TransRefName As XName = r.GetName("TransRef")
        Dim ReferenceName As XName = r.GetName("Reference")

        Dim root As New XElement(RootName)
        root.Add(New XElement(SessionIdName, SessionId))
        root.Add(New XElement(EventTypeName, "GetVoucher"))
        root.Add(New XElement(EventName,
                              New XElement(TypeName, ElecVoucherTypes.DefaultToken),
                              New XElement(TransRefName, TransRef),
                              New XElement(ReferenceName, SIReference)))

        Dim resp As XElement = PerformCommunication(root)
        Dim s As New BlueLabelAeon_Response(Of BlueLabelAeon_ElecVoucher)
        Dim x As New Xml.Serialization.XmlSerializer(s.GetType)
        s = x.Deserialize(resp.CreateReader)
        s.RawPayload = resp.ToString

        If SessionConfirmedMeter.data IsNot Nothing Then
            s.data.ConfirmedMeter = SessionConfirmedMeter.data
        End If

        Return s
    End Function

    ''' <summary>
    ''' Unlike the voucher request, this sends no Reference. It attaches the confirmed meter only
    ''' when one has been stored on this instance.
    ''' </summary>
    Public Function GetElectricityReprintByMeterNum(MeterNum As String) As BlueLabelAeon_Response(Of BlueLabelAeon_ElecVoucher)

        'Purpose:
        'To get the latest token for a specific meter

        '<request>
        '<SessionId></SessionId>
        '<EventType>Reprint</EventType>
        '<event>
        '<MeterNum></MeterNum> 
        '</event>
        '</request>

        Dim r As XNamespace = XNamespace.Get("")
        Dim RootName As XName = r.GetName("request")

        Dim SessionIdName As XName = r.GetName("SessionId")
        Dim EventTypeName As XName = r.GetName("EventType")
        Dim EventName As XName = r.GetName("event")

        Dim MeterNumName As XName = r.GetName("MeterNum")

        Dim root As New XElement(RootName)
        root.Add(New XElement(SessionIdName, SessionId))
        root.Add(New XElement(EventTypeName, "Reprint"))
        root.Add(New XElement(EventName,
                              New XElement(MeterNumName, MeterNum)))

        Dim resp As XElement = PerformCommunication(root)
        Dim s As New BlueLabelAeon_Response(Of BlueLabelAeon_ElecVoucher)
        Dim x As New Xml.Serialization.XmlSerializer(s.GetType)
        s = x.Deserialize(resp.CreateReader)
        s.RawPayload = resp.ToString

        If SessionConfirmedMeter IsNot Nothing AndAlso SessionConfirmedMeter.data IsNot Nothing Then
            s.data.ConfirmedMeter = SessionConfirmedMeter.data
        End If

        Return s
    End Function


    'Start InvoiceHook ----------------

    Public Sub InvoiceProcess(ddx As MelreDorContext, invoice As Inv_Invoice) Implements InvoiceHook.InvoiceProcess
        ' A first pass decides whether any line belongs to this integration, so an invoice without
        ' electricity lines returns before any connection is made.
        Dim anyValid As Boolean = False
        For Each L In invoice.Details
            If L.external_entityno = entity.entityno Then
                anyValid = True
            End If
        Next
        If Not anyValid Then
            Exit Sub
        End If

        invoice.SetProcessStatus("BLU: Connect")
        ' Connect runs outside the Try, so if Connect throws, Disconnect is not called. Once
        ' connected, the Finally disconnects even when a line fails, and the exception still
        ' reaches the caller.
        Connect()
        Try

        invoice.SetProcessStatus("BLU: Getting Electricity Tokens")
        For Each L In invoice.Details
            If L.external_entityno = entity.entityno Then
                'the id is the json containing the info
                Dim meterJson As BlueLabelAeon_ConfirmMeter_Request = BlueLabelAeon_ConfirmMeter_Request.fromJSON(L.external_id)
                Dim confirm As BlueLabelAeon_Response(Of BlueLabelAeon_ConfirmMeter) = AuthAndConfirmMeter(meterJson)
                Dim elec As BlueLabelAeon_Response(Of BlueLabelAeon_ElecVoucher) = GetElectricityVoucher(confirm.data.TransRef)
                ' The line is saved with the voucher text before the subscription record. If the
                ' second save fails, the line keeps its text without a link record.
                L.description_long = elec.data.GetText
                ddx.Save(L)

                ' Links the invoice detail number to the remote TransRef and stores the full XML
                ' reply, so the sale can be traced to the service's record.
                Dim sub1 As New Core_Brisavex_Subscribe
                sub1.setEntity(entity)
                sub1.local_id = L.invoicedetailno
                sub1.remote_id = elec.data.TransRef
                sub1.received_datetime = Date.Now
                sub1.payload = elec.RawPayload
                ddx.Save(sub1)
            End If
        Next

        Finally
        invoice.SetProcessStatus("BLU: Disconnect")
        Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Counts the lines of this entity. More than one sets an invoice-level error with an empty
    ''' column name and rejects the invoice; zero or one passes, so InvoiceProcess normally handles
    ''' a single line.
    ''' </summary>
    Public Function IsValid(invoice As Inv_Invoice) As Boolean Implements InvoiceHook.IsValid
        Dim cnt As Integer = 0
        For Each L In invoice.Details
            If L.external_entityno = entity.entityno Then
                cnt += 1
            End If
        Next
        If cnt > 1 Then
            invoice.SetColumnError("", "Can only sell one electricity voucher per invoice")
            Return False
        End If
        Return True
    End Function

    Public Sub Cancel(invoice As Inv_Invoice) Implements InvoiceHook.Cancel

    End Sub

    Public Sub LineDelete(ddx As MelreDorContext, line As Inv_Invoice_Detail) Implements InvoiceHook.LineDelete

    End Sub

    'END InvoiceHook ----------------

End Class
