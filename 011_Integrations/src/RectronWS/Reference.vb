' Declares two service client proxies and one data contract for a remote product data feed. Each
' client derives from the WCF ClientBase for its contract interface. Every operation method
' forwards its argument to the base channel, so a call goes from the caller to the client method,
' then the channel, then the remote endpoint, and back with the deserialized result. The
' constructors choose how the endpoint is found: from a named entry in application configuration,
' optionally with an overriding address, or from an explicit binding and address. ProductFull is
' the richer record that some feed operations return, and each of its data properties raises
' change notification.
Option Strict On
Option Explicit On


Namespace RectronWS
    
    ''' <summary>
    ''' Client for the second contract version. Operations take either a Guid customer key or a
    ''' string id, and they return a JSON string, an array of Product, or an unparsed stream.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class RectronExternalServiceV2Client
        Inherits System.ServiceModel.ClientBase(Of Integrations.RectronWS.IRectronExternalServiceV2)
        Implements Integrations.RectronWS.IRectronExternalServiceV2
        
        ''' <summary>
        ''' Uses the one endpoint configured for this contract in application configuration. When
        ''' configuration holds no endpoint or several endpoints for the contract, the WCF base
        ''' class cannot pick one and fails.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the configuration endpoint whose name matches, so that name must exist in
        ''' configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding and behaviours of the named endpoint but sends to the given address
        ''' string instead of the configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string form, but the address arrives as an EndpointAddress, which can also
        ''' carry identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all, because the caller supplies both the binding and the
        ''' address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Returns the feed already serialized as a JSON string, so the caller parses it. The Guid
        ''' is passed through unchanged.
        ''' </summary>
        Public Function GetDataFeedJSON(ByVal gCustomerID As System.Guid) As String Implements Integrations.RectronWS.IRectronExternalServiceV2.GetDataFeedJSON
            Return MyBase.Channel.GetDataFeedJSON(gCustomerID)
        End Function
        
        ''' <summary>
        ''' Takes the same customer key as GetDataFeedJSON, but the channel deserializes the reply
        ''' into a Product array.
        ''' </summary>
        Public Function GetDataFeed(ByVal gCustomerID As System.Guid) As Product() Implements Integrations.RectronWS.IRectronExternalServiceV2.GetDataFeed
            Return MyBase.Channel.GetDataFeed(gCustomerID)
        End Function
        
        ''' <summary>
        ''' Takes a string id instead of a Guid. Like every method here, it blocks until the remote
        ''' call completes or the channel faults.
        ''' </summary>
        Public Function GetRESTDataFeedCSVV2AccNo(ByVal id As String) As Product() Implements Integrations.RectronWS.IRectronExternalServiceV2.GetRESTDataFeedCSVV2AccNo
            Return MyBase.Channel.GetRESTDataFeedCSVV2AccNo(id)
        End Function
        
        ''' <summary>
        ''' Hands back the response body as a stream rather than objects, so reading and closing it
        ''' is left to the caller.
        ''' </summary>
        Public Function GetRESTDataFeedCSVV2(ByVal id As String) As System.IO.Stream Implements Integrations.RectronWS.IRectronExternalServiceV2.GetRESTDataFeedCSVV2
            Return MyBase.Channel.GetRESTDataFeedCSVV2(id)
        End Function
    End Class
    
    ''' <summary>
    ''' Data contract with an empty XML namespace, so its elements are written and matched without a
    ''' namespace qualifier. Elements the contract does not know are kept in ExtensionData through
    ''' IExtensibleDataObject and written back on reserialization, and INotifyPropertyChanged lets
    ''' bound views see edits.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="ProductFull", [Namespace]:=""),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class ProductFull
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Marked NonSerialized so that binary serialization, enabled by Serializable, skips the
        ''' unknown-element store. The data contract serializer fills it through the ExtensionData
        ''' property instead.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets serialized copies that lack this field still deserialize, and the
        ''' same holds for each backing field below.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AvailabilityField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PriceField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SupplierItemCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProductLineField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StatusField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UPCBarcodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CategoryField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SubCategoryField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProductManagerField As String
        
        ''' <summary>
        ''' The data contract serializer itself reads and writes this property. It raises no change
        ''' event because it holds no user data.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Code and Description carry no Order, so the serializer writes them first, in
        ''' alphabetical order, ahead of the ordered members 2 to 10.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Code() As String
            Get
                Return Me.CodeField
            End Get
            Set
                ' Strings are compared by reference, not by content. Assigning a different string
                ' instance with equal text still stores it and raises the event, while assigning
                ' the same instance raises nothing.
                If (Object.ReferenceEquals(Me.CodeField, value) <> true) Then
                    Me.CodeField = value
                    Me.RaisePropertyChanged("Code")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 puts Availability after the unordered members. The numbered sequence fixes the
        ''' element order on the wire, so renumbering changes what the service receives.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Availability() As Integer
            Get
                Return Me.AvailabilityField
            End Get
            Set
                ' Value types use Equals, so reassigning the same number is silent: setting 5 when
                ' 5 is stored raises no event.
                If (Me.AvailabilityField.Equals(value) <> true) Then
                    Me.AvailabilityField = value
                    Me.RaisePropertyChanged("Availability")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Price() As Decimal
            Get
                Return Me.PriceField
            End Get
            Set
                ' Decimal.Equals compares numeric value, so setting 10.50 when 10.5 is stored
                ' counts as equal. Nothing is raised, and the stored value keeps its old scale of
                ' 10.5.
                If (Me.PriceField.Equals(value) <> true) Then
                    Me.PriceField = value
                    Me.RaisePropertyChanged("Price")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property SupplierItemCode() As String
            Get
                Return Me.SupplierItemCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SupplierItemCodeField, value) <> true) Then
                    Me.SupplierItemCodeField = value
                    Me.RaisePropertyChanged("SupplierItemCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property ProductLine() As String
            Get
                Return Me.ProductLineField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ProductLineField, value) <> true) Then
                    Me.ProductLineField = value
                    Me.RaisePropertyChanged("ProductLine")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property Status() As String
            Get
                Return Me.StatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StatusField, value) <> true) Then
                    Me.StatusField = value
                    Me.RaisePropertyChanged("Status")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public Property UPCBarcode() As String
            Get
                Return Me.UPCBarcodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UPCBarcodeField, value) <> true) Then
                    Me.UPCBarcodeField = value
                    Me.RaisePropertyChanged("UPCBarcode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public Property Category() As String
            Get
                Return Me.CategoryField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CategoryField, value) <> true) Then
                    Me.CategoryField = value
                    Me.RaisePropertyChanged("Category")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public Property SubCategory() As String
            Get
                Return Me.SubCategoryField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SubCategoryField, value) <> true) Then
                    Me.SubCategoryField = value
                    Me.RaisePropertyChanged("SubCategory")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public Property ProductManager() As String
            Get
                Return Me.ProductManagerField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ProductManagerField, value) <> true) Then
                    Me.ProductManagerField = value
                    Me.RaisePropertyChanged("ProductManager")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Has no subscribers until a binding or caller attaches one.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so subclasses can signal changes to other properties. VB RaiseEvent does
        ''' nothing when no handler is attached, so no null check is needed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Client for the first contract version. Every operation takes a string id, and the results
    ''' differ by wire format (JSON or XML), by record type (Product or ProductFull), or by
    ''' returning an unparsed stream.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class RectronExternalServiceClient
        Inherits System.ServiceModel.ClientBase(Of Integrations.RectronWS.IRectronExternalService)
        Implements Integrations.RectronWS.IRectronExternalService
        
        ''' <summary>
        ''' Follows the same endpoint-selection rules as the other client's constructors, applied to
        ''' this contract's configuration entries.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The JSON and XML variants return the same Product array type. The format only changes
        ''' what travels over the wire, and the caller receives objects either way.
        ''' </summary>
        Public Function GetRESTDataFeedJSON(ByVal id As String) As Product() Implements Integrations.RectronWS.IRectronExternalService.GetRESTDataFeedJSON
            Return MyBase.Channel.GetRESTDataFeedJSON(id)
        End Function
        
        Public Function GetRESTDataFeedXML(ByVal id As String) As Product() Implements Integrations.RectronWS.IRectronExternalService.GetRESTDataFeedXML
            Return MyBase.Channel.GetRESTDataFeedXML(id)
        End Function
        
        Public Function GetRESTDataFeedJSONV2(ByVal id As String) As Product() Implements Integrations.RectronWS.IRectronExternalService.GetRESTDataFeedJSONV2
            Return MyBase.Channel.GetRESTDataFeedJSONV2(id)
        End Function
        
        Public Function GetRESTDataFeedXMLV2(ByVal id As String) As Product() Implements Integrations.RectronWS.IRectronExternalService.GetRESTDataFeedXMLV2
            Return MyBase.Channel.GetRESTDataFeedXMLV2(id)
        End Function
        
        ''' <summary>
        ''' The id is passed through untouched, and no validation happens on this side.
        ''' </summary>
        Public Function GetRESTDataFeedJSONV2AccNo(ByVal id As String) As Product() Implements Integrations.RectronWS.IRectronExternalService.GetRESTDataFeedJSONV2AccNo
            Return MyBase.Channel.GetRESTDataFeedJSONV2AccNo(id)
        End Function
        
        Public Function GetRESTDataFeedXMLV2AccNo(ByVal id As String) As Product() Implements Integrations.RectronWS.IRectronExternalService.GetRESTDataFeedXMLV2AccNo
            Return MyBase.Channel.GetRESTDataFeedXMLV2AccNo(id)
        End Function
        
        ''' <summary>
        ''' Nothing is deserialized here, unlike the list methods, so the caller must read the
        ''' content and close the stream.
        ''' </summary>
        Public Function GetDataFeedCSV(ByVal id As String) As System.IO.Stream Implements Integrations.RectronWS.IRectronExternalService.GetDataFeedCSV
            Return MyBase.Channel.GetDataFeedCSV(id)
        End Function
        
        ''' <summary>
        ''' Returns ProductFull records, whose members include category and subcategory.
        ''' </summary>
        Public Function GetRESTDataFeedJSONWithCategory(ByVal id As String) As ProductFull() Implements Integrations.RectronWS.IRectronExternalService.GetRESTDataFeedJSONWithCategory
            Return MyBase.Channel.GetRESTDataFeedJSONWithCategory(id)
        End Function
        
        Public Function GetRESTDataFeedXMLWithCategory(ByVal id As String) As ProductFull() Implements Integrations.RectronWS.IRectronExternalService.GetRESTDataFeedXMLWithCategory
            Return MyBase.Channel.GetRESTDataFeedXMLWithCategory(id)
        End Function
        
        Public Function GetDataFeedCSVWithCategory(ByVal id As String) As System.IO.Stream Implements Integrations.RectronWS.IRectronExternalService.GetDataFeedCSVWithCategory
            Return MyBase.Channel.GetDataFeedCSVWithCategory(id)
        End Function
    End Class
End Namespace
