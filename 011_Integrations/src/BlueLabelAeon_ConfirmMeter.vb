' Carries a meter-confirmation request and the customer data returned for it. The request holds
' only the meter number and amount. It round-trips through JSON, so it can be stored as text on an
' invoice line and read back when the sale is processed. Device credentials and the reference are
' added by the sender. The response class is filled by XML deserialization as the data part of a
' response, and it renders its customer and purchase-limit details as plain text lines.
Imports AppCore

Public Class BlueLabelAeon_ConfirmMeter_Request

    'See Page 9
    'Request
    '……………………………………………………....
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

    Public Property MeterNumber As String
    Public Property Amount As Decimal

    ''' <summary>
    ''' The invoice hook later parses this JSON back from a line's external id, so the property
    ''' names must stay in step with text already stored on lines.
    ''' </summary>
    Public Function toJSON() As String
        Return AppCore.DataTransfer.SerializeJson(Me, False, False, True)
    End Function

    Public Shared Function fromJSON(s As String) As BlueLabelAeon_ConfirmMeter_Request
        Return AppCore.DataTransfer.DeSerializeJson(Of BlueLabelAeon_ConfirmMeter_Request)(s)
    End Function

End Class


Public Class BlueLabelAeon_ConfirmMeter

    '........................................................
    'Response format
    '................................................................
    '<response Version=’1.0’>
    '<SessionId>decqcztx</SessionId>
    '<EventType>ConfirmationMeter</EventType>
    '<event>
    '<EventCode>0100</EventCode>
    '</event>
    '<data>
    '<TransRef> 1306021557526</TransRef>
    '<Reference>441</Reference>
    '<CustomerName>metername</CustomerName>
    '<CustomerAddress>address line 1
    'address line 2
    'address line3</CustomerAddress>
    '<CustomerDetails>
    '<Name>CustomerName</Name>
    '<Address>CustomerAddress</Address>
    '<StandNumber>random</StandNumber>
    '<Area>AreaDetail</Area>
    '</CustomerDetails>
    '</data>
    '</response>

    Public Property TransRef As String
    Public Property Reference As String
    Public Property CustomerName As String
    Public Property CustomerAddress As String

    Public Property CustomerDetails As CustomerDetail

    Public Class CustomerDetail
        Public Property Name As String
        Public Property Address As String
        Public Property StandNumber As String
        Public Property Area As String
    End Class

    <Xml.Serialization.XmlArrayItem("line")>
    <Xml.Serialization.XmlArray("Preformatted")>
    Public Property Preformatted As List(Of String)

    'Minimum Purchase Amt
    Public Property Min As Decimal

    'max Purchase Amt
    Public Property Max As Decimal

    'Utility Name for those with the ability to vend for multiple utilities. Blank for Eskom.
    Public Property Utility As String


    ''' <summary>
    ''' Acts only when no nested details arrived. It copies the flat name and address into a new
    ''' detail object and leaves StandNumber and Area as Nothing, so GetText then prints just those
    ''' two.
    ''' </summary>
    Public Sub FillEmptyCustomerDetail()
        If CustomerDetails Is Nothing Then
            CustomerDetails = New CustomerDetail
            CustomerDetails.Name = CustomerName
            CustomerDetails.Address = CustomerAddress
        End If
    End Sub


    ''' <summary>
    ''' Appends one "label: value" line and skips Nothing and empty strings. A decimal gets two
    ''' decimals with the current culture's group separator, so 1234.5 gives "Maximum Purchase Amt:
    ''' 1,234.50" in an English culture. A zero decimal is still printed, which is why GetText
    ''' checks Min and Max first.
    ''' </summary>
    Private Sub AddText(sb As System.Text.StringBuilder, descr As String, obval As Object)
        If obval Is Nothing Then Exit Sub
        If obval.GetType Is GetType(Decimal) Then
            Dim dec As Decimal = CType(obval, Decimal)
            sb.AppendLine(String.Format("{0}: {1:n2}", descr, dec))
            Exit Sub
        End If
        Dim val As String = obval.ToString
        If String.IsNullOrEmpty(val) Then Exit Sub
        sb.AppendLine(String.Format("{0}: {1}", descr, val))
    End Sub

    Public Function GetText() As String
        Dim sb As New System.Text.StringBuilder
        If CustomerDetails Is Nothing Then
            FillEmptyCustomerDetail()
        End If
        If Not CustomerDetails Is Nothing Then
            AddText(sb, "Name", CustomerDetails.Name)
            AddText(sb, "Address", CustomerDetails.Address)
            AddText(sb, "StandNumber", CustomerDetails.StandNumber)
            AddText(sb, "Area", CustomerDetails.Area)
        ElseIf Not Preformatted Is Nothing Then
            sb.AppendLine("Customer:")
            For Each L As String In Preformatted
                sb.AppendLine(L)
            Next
        End If

        ' A limit of zero or less is treated as absent, and each printed limit is preceded by a
        ' blank line. For example, Min 50 and Max 0 add an empty line and then "Minimum Purchase
        ' Amt / Debt Due: 50.00".
        If Min > 0 Then
            sb.AppendLine()
            AddText(sb, "Minimum Purchase Amt / Debt Due", Min)
        End If
        If Max > 0 Then
            sb.AppendLine()
            AddText(sb, "Maximum Purchase Amt", Max)
        End If
        Return sb.ToString
    End Function

End Class
