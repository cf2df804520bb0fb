Imports melredor

''' <summary>
''' Base for SMS gateways; Create picks the concrete sender from the "sms.provider" setting.
''' </summary>
Public MustInherit Class SMSSender

    Public MustOverride Sub VerifySettings(ddx As MelreDorContext)

    ''' <summary>
    ''' Creates an SMS Sender Instance based on System Setting
    ''' </summary>
    ''' <param name="ddx">The Company Context to create based on, for Thread Safetyy</param>
    Public Shared Function Create(ddx As MelreDorContext) As SMSSender
        ' The name is lower-cased before matching, so the configured value can be in any case, but
        ' every Case label below must stay lower-case.
        Dim provider = ddx.Config.getConfigStr("sms.provider", True).ToLowerInvariant
        If String.IsNullOrEmpty(provider) Then
            Throw New InvalidBizException("SMS Provider Not Selected")
        End If
        Select Case provider
            Case "clickatell"
                Return New SMS_Clickatell
            Case "clickatellv2"
                Return New SMS_Clickatell2
            ' Both provider names create the same sender.
            Case "smsportal", "bundlesms"
                Return New SMS_smsportal
            Case "bulksms.com"
                Return New SMS_bulksmscom
            Case "foneworx"
                Return New SMS_foneworx
            Case Else
                Throw New InvalidBizException(String.Format("Unknown Provider:{0}", provider))
        End Select
    End Function

    Public MustOverride Sub SendSMS(msg As String, number As String)

    ''' <summary>
    ''' Providers that do not override this always report True.
    ''' </summary>
    Public Overridable Function Check() As Boolean
        Return True
    End Function ' Not all business will have this

    ''' <summary>
    ''' Providers that do not override this always report a balance of 0.
    ''' </summary>
    Public Overridable Function GetBalance() As Decimal
        Return 0
    End Function ' Not all business will have this

End Class
