' Declares the client-side WCF service contract for a remote SOAP stock feed, through which a
' client proxy sends each call as a SOAP message. Every operation takes one request object and
' returns one response object, so parameters and results travel wrapped in those message types
' rather than as plain arguments. The interface itself holds no state.
Namespace KevroSoapWS
    
    
''' <summary>
''' ConfigurationName is the name an endpoint's contract setting in the application configuration
''' must use for WCF to bind a client to this interface, and Namespace sets the XML namespace of the
''' messages, so changing either breaks the link to the configuration or to the service.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(Namespace:="https://wslive.kevro.co.za/StockFeed.asmx", ConfigurationName:="KevroSoapWS.StockFeedSoap")>  _
Public Interface StockFeedSoap
        
        ''' <summary>
        ''' Action must equal the SOAP action the service expects for this call, while ReplyAction
        ''' "*" lets WCF accept the reply whatever its action header says.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/login", ReplyAction:="*")>  _
        Function login(ByVal request As Integrations.KevroSoapWS.loginRequest) As Integrations.KevroSoapWS.loginResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/GetFeedByEntityID", ReplyAction:="*")>  _
        Function GetFeedByEntityID(ByVal request As Integrations.KevroSoapWS.GetFeedByEntityIDRequest) As Integrations.KevroSoapWS.GetFeedByEntityIDResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/GetFeedByEntityIDAndStockID", ReplyAction:="*")>  _
        Function GetFeedByEntityIDAndStockID(ByVal request As Integrations.KevroSoapWS.GetFeedByEntityIDAndStockIDRequest) As Integrations.KevroSoapWS.GetFeedByEntityIDAndStockIDResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/GetFeedByEntityIDAndStockCode", ReplyAction:="*")>  _
        Function GetFeedByEntityIDAndStockCode(ByVal request As Integrations.KevroSoapWS.GetFeedByEntityIDAndStockCodeRequest) As Integrations.KevroSoapWS.GetFeedByEntityIDAndStockCodeResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/GetImagesByEntityIDAndStockHeaderID", ReplyAction:="*")>  _
        Function GetImagesByEntityIDAndStockHeaderID(ByVal request As Integrations.KevroSoapWS.GetImagesByEntityIDAndStockHeaderIDRequest) As Integrations.KevroSoapWS.GetImagesByEntityIDAndStockHeaderIDResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/GetCategoryImages", ReplyAction:="*")>  _
        Function GetCategoryImages(ByVal request As Integrations.KevroSoapWS.GetCategoryImagesRequest) As Integrations.KevroSoapWS.GetCategoryImagesResponse
        
        ''' <summary>
        ''' The action is split with &amp; only to fit the line; the parts join at compile time into
        ''' one string, so any edit to the split must keep every character.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/GetImagesByEntityIDAndStockHeaderIDAndColou" & _
            "r", ReplyAction:="*")>  _
        Function GetImagesByEntityIDAndStockHeaderIDAndColour(ByVal request As Integrations.KevroSoapWS.GetImagesByEntityIDAndStockHeaderIDAndColourRequest) As Integrations.KevroSoapWS.GetImagesByEntityIDAndStockHeaderIDAndColourResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/ListBrandingOptions", ReplyAction:="*")>  _
        Function ListBrandingOptions(ByVal request As Integrations.KevroSoapWS.ListBrandingOptionsRequest) As Integrations.KevroSoapWS.ListBrandingOptionsResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/GetAvailableReturnTypes", ReplyAction:="*")>  _
        Function GetAvailableReturnTypes(ByVal request As Integrations.KevroSoapWS.GetAvailableReturnTypesRequest) As Integrations.KevroSoapWS.GetAvailableReturnTypesResponse
        
        ''' <summary>
        ''' Like the others, this call is routed by its explicit Action, so renaming the method does
        ''' not change the SOAP action the service receives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://wslive.kevro.co.za/StockFeed.asmx/CheckIfSessionIsActive", ReplyAction:="*")>  _
        Function CheckIfSessionIsActive(ByVal request As Integrations.KevroSoapWS.CheckIfSessionIsActiveRequest) As Integrations.KevroSoapWS.CheckIfSessionIsActiveResponse
    End Interface

End Namespace
