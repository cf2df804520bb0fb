' Declares two client-side WCF service contracts for a remote product feed service. Callers pass
' either a string id or a customer Guid and get the feed back as deserialized Product or
' ProductFull arrays, as a raw String, or as a Stream to read themselves. Each operation is
' matched to the service by its explicit Action, and replies are expected to carry the matching
' ReplyAction.
Namespace RectronWS
    
    
''' <summary>
''' ConfigurationName is what an endpoint's contract entry in configuration must name, and both
''' interfaces here share the same Namespace, so their messages use the same XML namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(Namespace:="http://dealer.rectron.co.za/ExternalWS/", ConfigurationName:="RectronWS.IRectronExternalService")>  _
Public Interface IRectronExternalService
        
        ''' <summary>
        ''' The first six operations differ by name and Action but all return Product(), so the
        ''' format a name mentions is not visible in the signature; callers get whatever WCF
        ''' deserializes into Product.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedJSON", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedJSONResponse")>  _
        Function GetRESTDataFeedJSON(ByVal id As String) As Integrations.RectronWS.Product()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedXML", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedXMLResponse")>  _
        Function GetRESTDataFeedXML(ByVal id As String) As Integrations.RectronWS.Product()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedJSONV2", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedJSONV2Response")>  _
        Function GetRESTDataFeedJSONV2(ByVal id As String) As Integrations.RectronWS.Product()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedXMLV2", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedXMLV2Response")>  _
        Function GetRESTDataFeedXMLV2(ByVal id As String) As Integrations.RectronWS.Product()
        
        ''' <summary>
        ''' The Action and ReplyAction strings are split with &amp; only for line length and join at
        ''' compile time, so an edited split must keep every character.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedJSONV2Ac" & _
            "cNo", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedJSONV2Ac" & _
            "cNoResponse")>  _
        Function GetRESTDataFeedJSONV2AccNo(ByVal id As String) As Integrations.RectronWS.Product()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedXMLV2Acc" & _
            "No", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedXMLV2Acc" & _
            "NoResponse")>  _
        Function GetRESTDataFeedXMLV2AccNo(ByVal id As String) As Integrations.RectronWS.Product()
        
        ''' <summary>
        ''' A Stream result reaches the caller unparsed instead of as objects, so the caller must
        ''' read it and close it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetDataFeedCSV", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetDataFeedCSVResponse")>  _
        Function GetDataFeedCSV(ByVal id As String) As System.IO.Stream
        
        ''' <summary>
        ''' The WithCategory operations return ProductFull instead of Product, and the two element
        ''' types are not interchangeable in calling code.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedJSONWithCa" & _
            "tegory", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedJSONWithCa" & _
            "tegoryResponse")>  _
        Function GetRESTDataFeedJSONWithCategory(ByVal id As String) As Integrations.RectronWS.ProductFull()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedXMLWithCa" & _
            "tegory", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetRESTDataFeedXMLWithCa" & _
            "tegoryResponse")>  _
        Function GetRESTDataFeedXMLWithCategory(ByVal id As String) As Integrations.RectronWS.ProductFull()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetDataFeedCSVWithCatego" & _
            "ry", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalService/GetDataFeedCSVWithCatego" & _
            "ryResponse")>  _
        Function GetDataFeedCSVWithCategory(ByVal id As String) As System.IO.Stream
    End Interface
    
''' <summary>
''' This interface has its own ConfigurationName, so it needs a separate endpoint entry, and two of
''' its four operations take a customer Guid instead of a string id.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(Namespace:="http://dealer.rectron.co.za/ExternalWS/", ConfigurationName:="RectronWS.IRectronExternalServiceV2")>  _
Public Interface IRectronExternalServiceV2
        
        ''' <summary>
        ''' Returns the feed as a single String rather than typed objects, so parsing is left to the
        ''' caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalServiceV2/GetDataFeedJSON", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalServiceV2/GetDataFeedJSONResponse")>  _
        Function GetDataFeedJSON(ByVal gCustomerID As System.Guid) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalServiceV2/GetDataFeed", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalServiceV2/GetDataFeedResponse")>  _
        Function GetDataFeed(ByVal gCustomerID As System.Guid) As Integrations.RectronWS.Product()
        
        ''' <summary>
        ''' Returns Product() even though the similarly named operation below returns a Stream, so
        ''' the two are not substitutable.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalServiceV2/GetRESTDataFeedCSVV2Acc" & _
            "No", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalServiceV2/GetRESTDataFeedCSVV2Acc" & _
            "NoResponse")>  _
        Function GetRESTDataFeedCSVV2AccNo(ByVal id As String) As Integrations.RectronWS.Product()
        
        ''' <summary>
        ''' Streamed result like GetDataFeedCSV: the caller reads it to the end and closes it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalServiceV2/GetRESTDataFeedCSVV2", ReplyAction:="http://dealer.rectron.co.za/ExternalWS/IRectronExternalServiceV2/GetRESTDataFeedCSVV2Response")>  _
        Function GetRESTDataFeedCSVV2(ByVal id As String) As System.IO.Stream
    End Interface
    
End Namespace
