' Defines the SOAP message shapes for a stock-feed web service and the WCF client proxy that sends
' them. Each operation uses an unwrapped request and response message contract. The single Body
' field of each contract holds a data contract, and that body's data members, sorted by Order,
' become the child elements of the SOAP body element. StockFeedSoapClient offers every operation
' in two forms: a request-message form that passes the message to the WCF channel, and a
' flat-parameter form. The flat form builds the request and its body, calls the first form through
' the StockFeedSoap interface, and returns only the Response taken from the reply body. Changing
' any element name, namespace or Order here changes what is sent and what replies are matched
' against.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace KevroSoapWS
    
    ''' <summary>
    ''' Reply body for GetCategoryImages; StockFeedSoapClient.GetCategoryImages reads its single
    ''' member after the call returns and hands it to the caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
    Public Class GetCategoryImagesResponseBody
        
        ''' <summary>
        ''' Because EmitDefaultValue is false, a Nothing result is left out when this type is
        ''' written. On reading, a reply with no such element leaves the field Nothing, and the flat
        ''' client overload then returns Nothing instead of throwing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetCategoryImagesResult As Response
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetCategoryImagesResult As Response)
            MyBase.New
            Me.GetCategoryImagesResult = GetCategoryImagesResult
        End Sub
    End Class
    
    ''' <summary>
    ''' IsWrapped is false, so no extra wrapper element is added. The Body field's element named
    ''' GetImagesByEntityIDAndStockHeaderIDAndColour sits directly inside the SOAP body and serves
    ''' as the operation element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetImagesByEntityIDAndStockHeaderIDAndColourRequest
        
        ''' <summary>
        ''' The Name and Namespace here set the request's top element, and the service matches the
        ''' operation on them. Renaming the VB field changes nothing on the wire, but changing Name,
        ''' Namespace or Order would.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetImagesByEntityIDAndStockHeaderIDAndColour", [Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Order:=0)>  _
        Public Body As GetImagesByEntityIDAndStockHeaderIDAndColourRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The flat client overload uses the parameterless constructor and then assigns Body, so
        ''' either route produces the same message.
        ''' </summary>
        Public Sub New(ByVal Body As GetImagesByEntityIDAndStockHeaderIDAndColourRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Body data contract; its members are written as children of the operation element in
    ''' ascending Order, 0 through 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
    Public Class GetImagesByEntityIDAndStockHeaderIDAndColourRequestBody
        
        ''' <summary>
        ''' EmitDefaultValue is not false here, so entityID is always written: a value of 0 is sent
        ''' as 0 rather than omitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public entityID As Integer
        
        ''' <summary>
        ''' The string members username, psw, StockHeaderID and Colour are left out entirely when
        ''' Nothing, because EmitDefaultValue is false. An empty string is still written, as an
        ''' empty element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public username As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public psw As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public StockHeaderID As String
        
        ''' <summary>
        ''' Example: entityID 5, username "u", psw Nothing, StockHeaderID "H1" and Colour "Red"
        ''' produce child elements entityID, username, StockHeaderID and Colour in that order, with
        ''' no psw element at all.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Colour As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments map one-to-one onto the members. The client's flat overload assigns the fields
        ''' directly instead of calling this constructor, so the two paths must stay in step if a
        ''' member is added.
        ''' </summary>
        Public Sub New(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal StockHeaderID As String, ByVal Colour As String)
            MyBase.New
            Me.entityID = entityID
            Me.username = username
            Me.psw = psw
            Me.StockHeaderID = StockHeaderID
            Me.Colour = Colour
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply counterpart of the request above; its element name is the operation name with Response
    ''' appended, and incoming replies are matched on that name and namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetImagesByEntityIDAndStockHeaderIDAndColourResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetImagesByEntityIDAndStockHeaderIDAndColourResponse", [Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Order:=0)>  _
        Public Body As GetImagesByEntityIDAndStockHeaderIDAndColourResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetImagesByEntityIDAndStockHeaderIDAndColourResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds only the operation's Response, which
    ''' StockFeedSoapClient.GetImagesByEntityIDAndStockHeaderIDAndColour unwraps and returns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
    Public Class GetImagesByEntityIDAndStockHeaderIDAndColourResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetImagesByEntityIDAndStockHeaderIDAndColourResult As Response
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetImagesByEntityIDAndStockHeaderIDAndColourResult As Response)
            MyBase.New
            Me.GetImagesByEntityIDAndStockHeaderIDAndColourResult = GetImagesByEntityIDAndStockHeaderIDAndColourResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for ListBrandingOptions, unwrapped in the same way as the image request, so
    ''' the ListBrandingOptions element is placed directly in the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class ListBrandingOptionsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="ListBrandingOptions", [Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Order:=0)>  _
        Public Body As ListBrandingOptionsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ListBrandingOptionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same first four members, in the same Order, as the colour-filtered image request body, but
    ''' without Colour.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
    Public Class ListBrandingOptionsRequestBody
        
        ''' <summary>
        ''' Order 0 with default emission, so entityID always comes first, ahead of the credential
        ''' fields, even when it is 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public entityID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public username As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public psw As String
        
        ''' <summary>
        ''' Skipped when Nothing, so a call without a stock header ID sends only entityID, username
        ''' and psw.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public StockHeaderID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal StockHeaderID As String)
            MyBase.New
            Me.entityID = entityID
            Me.username = username
            Me.psw = psw
            Me.StockHeaderID = StockHeaderID
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for ListBrandingOptions; the element name ListBrandingOptionsResponse must
    ''' match what the service returns, or the Body field stays Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class ListBrandingOptionsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="ListBrandingOptionsResponse", [Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Order:=0)>  _
        Public Body As ListBrandingOptionsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ListBrandingOptionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' StockFeedSoapClient.ListBrandingOptions returns the single member of this body unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
    Public Class ListBrandingOptionsResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ListBrandingOptionsResult As Response
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ListBrandingOptionsResult As Response)
            MyBase.New
            Me.ListBrandingOptionsResult = ListBrandingOptionsResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetAvailableReturnTypes; its body carries only the entity and credential
    ''' fields, with no stock identifier or return type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetAvailableReturnTypesRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetAvailableReturnTypes", [Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Order:=0)>  _
        Public Body As GetAvailableReturnTypesRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetAvailableReturnTypesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Three members, Order 0 to 2. entityID is always written, while username and psw are omitted
    ''' when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
    Public Class GetAvailableReturnTypesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public entityID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public username As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public psw As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal entityID As Integer, ByVal username As String, ByVal psw As String)
            MyBase.New
            Me.entityID = entityID
            Me.username = username
            Me.psw = psw
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for GetAvailableReturnTypes, read by the matching flat overload on
    ''' StockFeedSoapClient.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetAvailableReturnTypesResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetAvailableReturnTypesResponse", [Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Order:=0)>  _
        Public Body As GetAvailableReturnTypesResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetAvailableReturnTypesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' The one member here is what the flat GetAvailableReturnTypes overload returns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
    Public Class GetAvailableReturnTypesResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetAvailableReturnTypesResult As Response
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetAvailableReturnTypesResult As Response)
            MyBase.New
            Me.GetAvailableReturnTypesResult = GetAvailableReturnTypesResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for CheckIfSessionIsActive. The body element is written even though it
    ''' carries no data, because the message contract always emits its Body member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckIfSessionIsActiveRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckIfSessionIsActive", [Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Order:=0)>  _
        Public Body As CheckIfSessionIsActiveRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As CheckIfSessionIsActiveRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' The contract has no members and sets no namespace of its own, so it serializes as an empty
    ''' CheckIfSessionIsActive element. That element's name and namespace come from the message
    ''' contract's Body attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute()>  _
    Public Class CheckIfSessionIsActiveRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckIfSessionIsActiveResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckIfSessionIsActiveResponse", [Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Order:=0)>  _
        Public Body As CheckIfSessionIsActiveResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As CheckIfSessionIsActiveResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for CheckIfSessionIsActive; the field stays Nothing if the reply has no result
    ''' element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
    Public Class CheckIfSessionIsActiveResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public CheckIfSessionIsActiveResult As Response
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal CheckIfSessionIsActiveResult As Response)
            MyBase.New
            Me.CheckIfSessionIsActiveResult = CheckIfSessionIsActiveResult
        End Sub
    End Class
    
    ''' <summary>
    ''' WCF client proxy for the StockFeedSoap contract. ClientBase supplies the channel and its
    ''' Open, Close and Abort lifetime. Once the channel has faulted, an instance cannot send
    ''' further calls and has to be aborted and replaced rather than reused.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class StockFeedSoapClient
        Inherits System.ServiceModel.ClientBase(Of Integrations.KevroSoapWS.StockFeedSoap)
        Implements Integrations.KevroSoapWS.StockFeedSoap
        
        ''' <summary>
        ''' Uses the one client endpoint in configuration for the StockFeedSoap contract. ClientBase
        ''' throws if there is no such endpoint, or if there is more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Chooses an endpoint from configuration by its name, for setups that define several
        ''' endpoints for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The remoteAddress string replaces the configured address while keeping that endpoint's
        ''' binding and behaviours.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the endpoint entirely from code, with no configuration lookup, so the binding
        ''' must match what the service expects.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Request-message form. The EditorBrowsable attribute hides it from IntelliSense, but it
        ''' can still be called, and the flat overload below sends through it.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function login(ByVal request As loginRequest) As loginResponse Implements StockFeedSoap.login
            ' ClientBase opens the channel on first use. Transport errors and SOAP faults surface
            ' from this call as exceptions and pass straight to the caller.
            Return MyBase.Channel.login(request)
        End Function
        
        ''' <summary>
        ''' Flat form: copies the five arguments into a new loginRequestBody, sends it, and returns
        ''' loginResult from the reply body.
        ''' </summary>
        Public Function login(ByVal TokenKey As String, ByVal username As String, ByVal psw As String, ByVal EntityName As String, ByVal entityID As Integer) As Response
            Dim inValue As loginRequest = New loginRequest()
            inValue.Body = New loginRequestBody()
            inValue.Body.TokenKey = TokenKey
            inValue.Body.username = username
            inValue.Body.psw = psw
            inValue.Body.EntityName = EntityName
            inValue.Body.entityID = entityID
            ' Casting Me to StockFeedSoap calls the interface implementation above. Every flat
            ' overload therefore shares one send path through Channel.
            Dim retVal As loginResponse = CType(Me,StockFeedSoap).login(inValue)
            ' If the reply has no Body, this line throws NullReferenceException; if it has a Body
            ' without a result, Nothing is returned.
            Return retVal.Body.loginResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetFeedByEntityID(ByVal request As GetFeedByEntityIDRequest) As GetFeedByEntityIDResponse Implements StockFeedSoap.GetFeedByEntityID
            Return MyBase.Channel.GetFeedByEntityID(request)
        End Function
        
        ''' <summary>
        ''' Same build, send and unwrap sequence as login, with the four arguments copied into the
        ''' body and ReturnType forwarded exactly as given.
        ''' </summary>
        Public Function GetFeedByEntityID(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal ReturnType As String) As Response
            Dim inValue As GetFeedByEntityIDRequest = New GetFeedByEntityIDRequest()
            inValue.Body = New GetFeedByEntityIDRequestBody()
            inValue.Body.entityID = entityID
            inValue.Body.username = username
            inValue.Body.psw = psw
            inValue.Body.ReturnType = ReturnType
            Dim retVal As GetFeedByEntityIDResponse = CType(Me,StockFeedSoap).GetFeedByEntityID(inValue)
            Return retVal.Body.GetFeedByEntityIDResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetFeedByEntityIDAndStockID(ByVal request As GetFeedByEntityIDAndStockIDRequest) As GetFeedByEntityIDAndStockIDResponse Implements StockFeedSoap.GetFeedByEntityIDAndStockID
            Return MyBase.Channel.GetFeedByEntityIDAndStockID(request)
        End Function
        
        ''' <summary>
        ''' Differs from GetFeedByEntityIDAndStockCode only in carrying a StockID field instead of
        ''' StockCode; both also forward ReturnType.
        ''' </summary>
        Public Function GetFeedByEntityIDAndStockID(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal StockID As String, ByVal ReturnType As String) As Response
            Dim inValue As GetFeedByEntityIDAndStockIDRequest = New GetFeedByEntityIDAndStockIDRequest()
            inValue.Body = New GetFeedByEntityIDAndStockIDRequestBody()
            inValue.Body.entityID = entityID
            inValue.Body.username = username
            inValue.Body.psw = psw
            inValue.Body.StockID = StockID
            inValue.Body.ReturnType = ReturnType
            Dim retVal As GetFeedByEntityIDAndStockIDResponse = CType(Me,StockFeedSoap).GetFeedByEntityIDAndStockID(inValue)
            Return retVal.Body.GetFeedByEntityIDAndStockIDResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetFeedByEntityIDAndStockCode(ByVal request As GetFeedByEntityIDAndStockCodeRequest) As GetFeedByEntityIDAndStockCodeResponse Implements StockFeedSoap.GetFeedByEntityIDAndStockCode
            Return MyBase.Channel.GetFeedByEntityIDAndStockCode(request)
        End Function
        
        ''' <summary>
        ''' Same sequence as the StockID variant, keyed by StockCode instead.
        ''' </summary>
        Public Function GetFeedByEntityIDAndStockCode(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal StockCode As String, ByVal ReturnType As String) As Response
            Dim inValue As GetFeedByEntityIDAndStockCodeRequest = New GetFeedByEntityIDAndStockCodeRequest()
            inValue.Body = New GetFeedByEntityIDAndStockCodeRequestBody()
            inValue.Body.entityID = entityID
            inValue.Body.username = username
            inValue.Body.psw = psw
            inValue.Body.StockCode = StockCode
            inValue.Body.ReturnType = ReturnType
            Dim retVal As GetFeedByEntityIDAndStockCodeResponse = CType(Me,StockFeedSoap).GetFeedByEntityIDAndStockCode(inValue)
            Return retVal.Body.GetFeedByEntityIDAndStockCodeResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetImagesByEntityIDAndStockHeaderID(ByVal request As GetImagesByEntityIDAndStockHeaderIDRequest) As GetImagesByEntityIDAndStockHeaderIDResponse Implements StockFeedSoap.GetImagesByEntityIDAndStockHeaderID
            Return MyBase.Channel.GetImagesByEntityIDAndStockHeaderID(request)
        End Function
        
        ''' <summary>
        ''' Sends entityID, the credentials, StockHeaderID and ReturnType, then returns
        ''' GetImagesByEntityIDAndStockHeaderIDResult from the reply.
        ''' </summary>
        Public Function GetImagesByEntityIDAndStockHeaderID(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal StockHeaderID As String, ByVal ReturnType As String) As Response
            Dim inValue As GetImagesByEntityIDAndStockHeaderIDRequest = New GetImagesByEntityIDAndStockHeaderIDRequest()
            inValue.Body = New GetImagesByEntityIDAndStockHeaderIDRequestBody()
            inValue.Body.entityID = entityID
            inValue.Body.username = username
            inValue.Body.psw = psw
            inValue.Body.StockHeaderID = StockHeaderID
            inValue.Body.ReturnType = ReturnType
            Dim retVal As GetImagesByEntityIDAndStockHeaderIDResponse = CType(Me,StockFeedSoap).GetImagesByEntityIDAndStockHeaderID(inValue)
            Return retVal.Body.GetImagesByEntityIDAndStockHeaderIDResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetCategoryImages(ByVal request As GetCategoryImagesRequest) As GetCategoryImagesResponse Implements StockFeedSoap.GetCategoryImages
            Return MyBase.Channel.GetCategoryImages(request)
        End Function
        
        ''' <summary>
        ''' Category images take no stock identifier; only entityID, the credentials and ReturnType
        ''' go into the body.
        ''' </summary>
        Public Function GetCategoryImages(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal ReturnType As String) As Response
            Dim inValue As GetCategoryImagesRequest = New GetCategoryImagesRequest()
            inValue.Body = New GetCategoryImagesRequestBody()
            inValue.Body.entityID = entityID
            inValue.Body.username = username
            inValue.Body.psw = psw
            inValue.Body.ReturnType = ReturnType
            Dim retVal As GetCategoryImagesResponse = CType(Me,StockFeedSoap).GetCategoryImages(inValue)
            Return retVal.Body.GetCategoryImagesResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetImagesByEntityIDAndStockHeaderIDAndColour(ByVal request As GetImagesByEntityIDAndStockHeaderIDAndColourRequest) As GetImagesByEntityIDAndStockHeaderIDAndColourResponse Implements StockFeedSoap.GetImagesByEntityIDAndStockHeaderIDAndColour
            Return MyBase.Channel.GetImagesByEntityIDAndStockHeaderIDAndColour(request)
        End Function
        
        ''' <summary>
        ''' Unlike the other image and feed overloads, this one has no ReturnType. A Nothing
        ''' StockHeaderID or Colour is simply left out of the message, not rejected here.
        ''' </summary>
        Public Function GetImagesByEntityIDAndStockHeaderIDAndColour(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal StockHeaderID As String, ByVal Colour As String) As Response
            Dim inValue As GetImagesByEntityIDAndStockHeaderIDAndColourRequest = New GetImagesByEntityIDAndStockHeaderIDAndColourRequest()
            inValue.Body = New GetImagesByEntityIDAndStockHeaderIDAndColourRequestBody()
            inValue.Body.entityID = entityID
            inValue.Body.username = username
            inValue.Body.psw = psw
            inValue.Body.StockHeaderID = StockHeaderID
            inValue.Body.Colour = Colour
            Dim retVal As GetImagesByEntityIDAndStockHeaderIDAndColourResponse = CType(Me,StockFeedSoap).GetImagesByEntityIDAndStockHeaderIDAndColour(inValue)
            Return retVal.Body.GetImagesByEntityIDAndStockHeaderIDAndColourResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function ListBrandingOptions(ByVal request As ListBrandingOptionsRequest) As ListBrandingOptionsResponse Implements StockFeedSoap.ListBrandingOptions
            Return MyBase.Channel.ListBrandingOptions(request)
        End Function
        
        ''' <summary>
        ''' Builds the four-member ListBrandingOptions body; passing Nothing for StockHeaderID sends
        ''' the request without that element.
        ''' </summary>
        Public Function ListBrandingOptions(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal StockHeaderID As String) As Response
            Dim inValue As ListBrandingOptionsRequest = New ListBrandingOptionsRequest()
            inValue.Body = New ListBrandingOptionsRequestBody()
            inValue.Body.entityID = entityID
            inValue.Body.username = username
            inValue.Body.psw = psw
            inValue.Body.StockHeaderID = StockHeaderID
            Dim retVal As ListBrandingOptionsResponse = CType(Me,StockFeedSoap).ListBrandingOptions(inValue)
            ' Throws NullReferenceException if the reply carries no Body; a missing result element
            ' gives Nothing.
            Return retVal.Body.ListBrandingOptionsResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetAvailableReturnTypes(ByVal request As GetAvailableReturnTypesRequest) As GetAvailableReturnTypesResponse Implements StockFeedSoap.GetAvailableReturnTypes
            Return MyBase.Channel.GetAvailableReturnTypes(request)
        End Function
        
        ''' <summary>
        ''' Sends only entityID, username and psw, and returns whatever Response the service
        ''' supplies.
        ''' </summary>
        Public Function GetAvailableReturnTypes(ByVal entityID As Integer, ByVal username As String, ByVal psw As String) As Response
            Dim inValue As GetAvailableReturnTypesRequest = New GetAvailableReturnTypesRequest()
            inValue.Body = New GetAvailableReturnTypesRequestBody()
            inValue.Body.entityID = entityID
            inValue.Body.username = username
            inValue.Body.psw = psw
            Dim retVal As GetAvailableReturnTypesResponse = CType(Me,StockFeedSoap).GetAvailableReturnTypes(inValue)
            Return retVal.Body.GetAvailableReturnTypesResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CheckIfSessionIsActive(ByVal request As CheckIfSessionIsActiveRequest) As CheckIfSessionIsActiveResponse Implements StockFeedSoap.CheckIfSessionIsActive
            Return MyBase.Channel.CheckIfSessionIsActive(request)
        End Function
        
        ''' <summary>
        ''' Takes no arguments and sends an empty body, so no entity ID or credentials travel with
        ''' this particular call.
        ''' </summary>
        Public Function CheckIfSessionIsActive() As Response
            Dim inValue As CheckIfSessionIsActiveRequest = New CheckIfSessionIsActiveRequest()
            inValue.Body = New CheckIfSessionIsActiveRequestBody()
            Dim retVal As CheckIfSessionIsActiveResponse = CType(Me,StockFeedSoap).CheckIfSessionIsActive(inValue)
            Return retVal.Body.CheckIfSessionIsActiveResult
        End Function
    End Class
End Namespace
