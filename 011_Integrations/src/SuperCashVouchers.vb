''' <summary>
''' Two session clients for further vending services, built on the same base class as the
''' electricity sale. Each has methods that overwrite the connection settings with fixed values.
''' Each also has an authentication request that opens a session for one transaction type and stores
''' the returned SessionId, and a list request that sends that SessionId with an empty event.
''' Authentication has to run first, since the list request only reads the stored SessionId.
''' </summary>
Public Class BlueLabelAeon_BillPayment
    Inherits BlueLabelAeon1


    ''' <summary>
    ''' Sets the same fixed host, port and device values as the electricity class's test method.
    ''' TestModeAirtime below uses a different host and port.
    ''' </summary>
    Public Sub TestModeElectricity()
        IPAddress = "196.26.170.3"
        IPPort = 7893
        DeviceID = "YOUR_DEVICE_ID"
        DeviceSerial = "YOUR_DEVICE_SERIAL"
        UserPin = "YOUR_USER_PIN"
    End Sub

    Public Sub TestModeAirtime()
        IPAddress = "196.38.158.118"
        IPPort = 7898
        DeviceID = "YOUR_DEVICE_ID"
        DeviceSerial = "YOUR_DEVICE_SERIAL"
        UserPin = "YOUR_USER_PIN"
    End Sub

    ''' <summary>
    ''' Unlike the electricity authentication, this sends no Reference element, and TransType
    ''' selects fine payment. A reply without a SessionId child makes reading Value throw
    ''' NullReferenceException.
    ''' </summary>
    Public Sub AuthenticateBillPay()
        '    
        '<request>
        '<EventType>Authentication</EventType>
        '<event>
        '<UserPin></UserPin>
        '<DeviceId></DeviceId> 
        '<DeviceSer></DeviceSer>
        '<TransType></TransType>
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

        Dim root As New XElement(RootName)
        root.Add(New XElement(EventTypeName, "Authentication"))
        root.Add(New XElement(EventName,
                              New XElement(UserPinName, UserPin),
                              New XElement(DeviceIDName, DeviceID),
                              New XElement(DeviceSerName, DeviceSerial),
                              New XElement(TransTypeName, "VASSyntellFinePayment")))

        Dim resp As XElement = PerformCommunication(root)
        SessionId = resp.Element("SessionId").Value
    End Sub

    Public Function GetBillProductList() As BlueLabelAeon_Response(Of BlueLabelAeon_ElecVoucher)
        '<request>
        '<SessionId></SessionId>
        '<EventType>ProductList</EventType>
        '<event></event>
        '</request>

        Dim r As XNamespace = XNamespace.Get("")
        Dim RootName As XName = r.GetName("request")

        Dim SessionIdName As XName = r.GetName("SessionId")
        Dim EventTypeName As XName = r.GetName("EventType")
        Dim EventName As XName = r.GetName("event")

        Dim root As New XElement(RootName)
        root.Add(New XElement(SessionIdName, SessionId))
        root.Add(New XElement(EventTypeName, "ProductList"))
        ' Passing an empty string as content makes XElement write <event></event> rather than a
        ' self-closing <event />, matching the request shape above.
        root.Add(New XElement(EventName, ""))

        Dim resp As XElement = PerformCommunication(root)
        Dim s As New BlueLabelAeon_Response(Of BlueLabelAeon_ElecVoucher)
        Return s
    End Function

End Class

''' <summary>
''' Client for a voucher service that follows the bill-payment pattern: fixed test settings,
''' authentication with TransType C4C_Voucher, and a supplier-list request under the resulting
''' session.
''' </summary>
Public Class BlueLabelAeon_Chat4Change
    Inherits BlueLabelAeon1


    ''' <summary>
    ''' Uses the same host and port as TestModeAirtime in the bill-payment class.
    ''' </summary>
    Public Sub TestMode()
        IPAddress = "196.38.158.118"
        IPPort = 7898
        DeviceID = "YOUR_DEVICE_ID"
        DeviceSerial = "YOUR_DEVICE_SERIAL"
        UserPin = "YOUR_USER_PIN"
    End Sub

    ''' <summary>
    ''' Keeps only the SessionId of the reply, which GetSupplierList sends next. A missing SessionId
    ''' child throws NullReferenceException when Value is read.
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

        Dim root As New XElement(RootName)
        root.Add(New XElement(EventTypeName, "Authentication"))
        root.Add(New XElement(EventName,
                              New XElement(UserPinName, UserPin),
                              New XElement(DeviceIDName, DeviceID),
                              New XElement(DeviceSerName, DeviceSerial),
                              New XElement(TransTypeName, "C4C_Voucher")))

        Dim resp As XElement = PerformCommunication(root)
        SessionId = resp.Element("SessionId").Value
    End Sub

    ''' <summary>
    ''' Needs Authenticate to have run on this instance first, since the request carries only the
    ''' stored SessionId and the ListSuppliers event type.
    ''' </summary>
    Public Function GetSupplierList() As BlueLabelAeon_Response(Of BlueLabelAeon_ElecVoucher)
        '<request>
        '<SessionId></SessionId>
        '<EventType>ListSuppliers</EventType>
        '<event></event>
        '</request>

        Dim r As XNamespace = XNamespace.Get("")
        Dim RootName As XName = r.GetName("request")

        Dim SessionIdName As XName = r.GetName("SessionId")
        Dim EventTypeName As XName = r.GetName("EventType")
        Dim EventName As XName = r.GetName("event")

        Dim root As New XElement(RootName)
        root.Add(New XElement(SessionIdName, SessionId))
        root.Add(New XElement(EventTypeName, "ListSuppliers"))
        root.Add(New XElement(EventName, ""))

        Dim resp As XElement = PerformCommunication(root)
        Dim s As New BlueLabelAeon_Response(Of BlueLabelAeon_ElecVoucher)
        Return s
    End Function


End Class
