' Defines the WCF message and data contracts for calling a SOAP service's operations: login,
' GetFeedByEntityID, GetFeedByEntityIDAndStockID, GetFeedByEntityIDAndStockCode,
' GetImagesByEntityIDAndStockHeaderID and GetCategoryImages. Each operation pairs a request
' message and a response message, and both are unwrapped. In each, the single Body member becomes
' the SOAP body element itself: it is named after the operation on the request and after the
' operation plus "Response" on the reply. The body classes carry the parameters as ordered data
' members. Each response body class defined here holds one shared Response object, whose
' Callresult, ResponseData and ErrorMsg are what a caller reads. Every body member uses the same
' XML namespace, and it must match the service's for messages to bind.
Imports System
Imports System.Runtime.Serialization
Imports System.ServiceModel


Namespace KevroSoapWS

	''' <summary>
	''' Result record carried inside each response body class defined here. Because it is also
	''' marked Serializable, it can go through binary serialization, where the OptionalField markers
	''' let a stream lacking ResponseData or ErrorMsg still load.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
	 System.Runtime.Serialization.DataContractAttribute(Name:="Response", [Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx"),  _
	 System.SerializableAttribute()>  _
	Public Class Response
		Inherits Object
		Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
		
		''' <summary>
		''' Keeps XML elements the data contract serializer read but has no member for, so they
		''' survive a read-then-write round trip. NonSerialized keeps it out of binary
		''' serialization.
		''' </summary>
		<System.NonSerializedAttribute()>  _
		Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
		
		Private CallresultField As Boolean
		
		<System.Runtime.Serialization.OptionalFieldAttribute()>  _
		Private ResponseDataField As String
		
		<System.Runtime.Serialization.OptionalFieldAttribute()>  _
		Private ErrorMsgField As String
		
		'''<summary>
		'''Retrieves the serialization data contained in this instance.
		'''</summary>
		Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
			Get
				Return Me.extensionDataField
			End Get
			Set
				Me.extensionDataField = value
			End Set
		End Property
		
		''' <summary>
		''' IsRequired makes data contract deserialization fail when a reply lacks this element, so
		''' a missing flag raises an error instead of reading as False.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
		Public Property Callresult() As Boolean
			Get
				Return Me.CallresultField
			End Get
			Set
				' Notifies only on a real change: assigning the current value again, including the
				' initial False, raises nothing.
				If (Me.CallresultField.Equals(value) <> true) Then
					Me.CallresultField = value
					Me.RaisePropertyChanged("Callresult")
				End If
			End Set
		End Property
		
		''' <summary>
		''' With EmitDefaultValue False, a Nothing value writes no element, and an absent element on
		''' read leaves this Nothing, so check it before use. Members without Order come first
		''' alphabetically, then ordered ones, giving the sequence Callresult, ResponseData,
		''' ErrorMsg.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
		Public Property ResponseData() As String
			Get
				Return Me.ResponseDataField
			End Get
			Set
				' Compares references rather than text, so assigning an equal string held in a
				' different instance still counts as a change and raises the event.
				If (object.ReferenceEquals(Me.ResponseDataField, value) <> true) Then
					Me.ResponseDataField = value
					Me.RaisePropertyChanged("ResponseData")
				End If
			End Set
		End Property
		
		''' <summary>
		''' Order 2 places this after the two unordered members; like ResponseData, it is omitted
		''' when Nothing and comes back Nothing when absent.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public Property ErrorMsg() As String
			Get
				Return Me.ErrorMsgField
			End Get
			Set
				If (object.ReferenceEquals(Me.ErrorMsgField, value) <> true) Then
					Me.ErrorMsgField = value
					Me.RaisePropertyChanged("ErrorMsg")
				End If
			End Set
		End Property
		
		''' <summary>
		''' Raised only through RaisePropertyChanged, with the changed property's name in the event
		''' arguments.
		''' </summary>
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		
		''' <summary>
		''' Protected so a derived class can notify for its own members; RaiseEvent does nothing
		''' when no handler is attached.
		''' </summary>
		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End Sub
	End Class


	''' <summary>
	''' Unwrapped message contract: Body is written directly as the SOAP body element named login,
	''' so the loginRequestBody fields appear as its children with no extra wrapper element.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class loginRequest
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="login", Order:=0)>  _
		Public Body As loginRequestBody
		
		Public Sub New()
			MyBase.New()
		End Sub
		
		Public Sub New(ByVal Body As loginRequestBody)
			MyBase.New()
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Parameters for login. Order 0 to 4 fixes the element sequence as TokenKey, username, psw,
	''' EntityName, entityID, and the receiving side reads them in that sequence.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class loginRequestBody
		Inherits Object
		
		''' <summary>
		''' Each String member with EmitDefaultValue False is left out of the message entirely when
		''' Nothing, rather than being sent as an empty element.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public TokenKey As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public username As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public psw As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
		Public EntityName As String
		
		''' <summary>
		''' Lacks EmitDefaultValue False, so entityID is always written, and an unset value goes out
		''' as 0.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
		Public entityID As Integer
		
		Public Sub New()
			MyBase.New
		End Sub
		
		''' <summary>
		''' Assigns every field in contract order. Pass Nothing for any string that should be
		''' omitted from the message.
		''' </summary>
		Public Sub New(ByVal TokenKey As String, ByVal username As String, ByVal psw As String, ByVal EntityName As String, ByVal entityID As Integer)
			MyBase.New
			Me.TokenKey = TokenKey
			Me.username = username
			Me.psw = psw
			Me.EntityName = EntityName
			Me.entityID = entityID
		End Sub
	End Class


	''' <summary>
	''' Reply to login: the body element named loginResponse is read straight into Body.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class loginResponse
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="loginResponse", Order:=0)>  _
		Public Body As loginResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As loginResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' On write, loginResult is omitted when it is Nothing. On read, an absent element leaves it
	''' Nothing, so check it before reading Callresult.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class loginResponseBody
		Inherits Object
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public loginResult As Response
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal loginResult As Response)
			MyBase.New
			Me.loginResult = loginResult
		End Sub
	End Class


	''' <summary>
	''' Request for GetFeedByEntityID; the fields sent are those of its body type, wrapped under the
	''' element GetFeedByEntityID.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetFeedByEntityIDRequest
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetFeedByEntityID", Order:=0)>  _
		Public Body As GetFeedByEntityIDRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetFeedByEntityIDRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Reply for GetFeedByEntityID, unwrapped like the others so the GetFeedByEntityIDResponse
	''' element maps onto Body.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetFeedByEntityIDResponse
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetFeedByEntityIDResponse", Order:=0)>  _
		Public Body As GetFeedByEntityIDResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetFeedByEntityIDResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Carries the single Response for GetFeedByEntityID under the element GetFeedByEntityIDResult.
	''' An absent element leaves it Nothing.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class GetFeedByEntityIDResponseBody
		Inherits Object
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public GetFeedByEntityIDResult As Response
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal GetFeedByEntityIDResult As Response)
			MyBase.New
			Me.GetFeedByEntityIDResult = GetFeedByEntityIDResult
		End Sub
	End Class


	''' <summary>
	''' Request for GetFeedByEntityIDAndStockID; Body becomes the GetFeedByEntityIDAndStockID
	''' element.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetFeedByEntityIDAndStockIDRequest
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetFeedByEntityIDAndStockID", Order:=0)>  _
		Public Body As GetFeedByEntityIDAndStockIDRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetFeedByEntityIDAndStockIDRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Here entityID leads (Order 0), followed by username, psw, StockID and ReturnType, whereas
	''' the login body puts entityID last. The sequence differs per operation, so Order values must
	''' not be copied between body classes.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class GetFeedByEntityIDAndStockIDRequestBody
		Inherits Object
		
		''' <summary>
		''' Written even when 0, because EmitDefaultValue is left at its default.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
		Public entityID As Integer
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public username As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public psw As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
		Public StockID As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
		Public ReturnType As String
		
		Public Sub New()
			MyBase.New
		End Sub
		
		''' <summary>
		''' Parameters follow the same order as the element sequence; a Nothing string is omitted
		''' from the message.
		''' </summary>
		Public Sub New(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal StockID As String, ByVal ReturnType As String)
			MyBase.New
			Me.entityID = entityID
			Me.username = username
			Me.psw = psw
			Me.StockID = StockID
			Me.ReturnType = ReturnType
		End Sub
	End Class


	''' <summary>
	''' Reply for GetFeedByEntityIDAndStockID; the body element name is the operation name plus
	''' Response.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetFeedByEntityIDAndStockIDResponse
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetFeedByEntityIDAndStockIDResponse", Order:=0)>  _
		Public Body As GetFeedByEntityIDAndStockIDResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetFeedByEntityIDAndStockIDResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Holds the Response for GetFeedByEntityIDAndStockID; Nothing both when the reply omits it and
	''' when it is left unset before writing.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class GetFeedByEntityIDAndStockIDResponseBody
		Inherits Object
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public GetFeedByEntityIDAndStockIDResult As Response
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal GetFeedByEntityIDAndStockIDResult As Response)
			MyBase.New
			Me.GetFeedByEntityIDAndStockIDResult = GetFeedByEntityIDAndStockIDResult
		End Sub
	End Class


	''' <summary>
	''' Request for GetFeedByEntityIDAndStockCode, unwrapped so Body is the
	''' GetFeedByEntityIDAndStockCode element.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetFeedByEntityIDAndStockCodeRequest
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetFeedByEntityIDAndStockCode", Order:=0)>  _
		Public Body As GetFeedByEntityIDAndStockCodeRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetFeedByEntityIDAndStockCodeRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Reply for GetFeedByEntityIDAndStockCode; Body receives the
	''' GetFeedByEntityIDAndStockCodeResponse element.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetFeedByEntityIDAndStockCodeResponse
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetFeedByEntityIDAndStockCodeResponse", Order:=0)>  _
		Public Body As GetFeedByEntityIDAndStockCodeResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetFeedByEntityIDAndStockCodeResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Request for GetImagesByEntityIDAndStockHeaderID; Body is written as the element of that
	''' name.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetImagesByEntityIDAndStockHeaderIDRequest
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetImagesByEntityIDAndStockHeaderID", Order:=0)>  _
		Public Body As GetImagesByEntityIDAndStockHeaderIDRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetImagesByEntityIDAndStockHeaderIDRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Reply for GetImagesByEntityIDAndStockHeaderID, mapped onto Body in the same unwrapped way.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetImagesByEntityIDAndStockHeaderIDResponse
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetImagesByEntityIDAndStockHeaderIDResponse", Order:=0)>  _
		Public Body As GetImagesByEntityIDAndStockHeaderIDResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetImagesByEntityIDAndStockHeaderIDResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Holds the Response for the image lookup under GetImagesByEntityIDAndStockHeaderIDResult. A
	''' missing element leaves it Nothing.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class GetImagesByEntityIDAndStockHeaderIDResponseBody
		Inherits Object
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public GetImagesByEntityIDAndStockHeaderIDResult As Response
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal GetImagesByEntityIDAndStockHeaderIDResult As Response)
			MyBase.New
			Me.GetImagesByEntityIDAndStockHeaderIDResult = GetImagesByEntityIDAndStockHeaderIDResult
		End Sub
	End Class


	''' <summary>
	''' Request for GetCategoryImages; Body becomes the GetCategoryImages element.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetCategoryImagesRequest
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetCategoryImages", Order:=0)>  _
		Public Body As GetCategoryImagesRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetCategoryImagesRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class


	''' <summary>
	''' Same layout as the stock-ID body without StockID: entityID first, then username, psw and
	''' ReturnType. Only entityID is sent when its value is the default.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class GetCategoryImagesRequestBody
		Inherits Object
		
		<System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
		Public entityID As Integer
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public username As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public psw As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
		Public ReturnType As String
		
		Public Sub New()
			MyBase.New
		End Sub
		
		''' <summary>
		''' Arguments map one-to-one onto the fields in element order.
		''' </summary>
		Public Sub New(ByVal entityID As Integer, ByVal username As String, ByVal psw As String, ByVal ReturnType As String)
			MyBase.New
			Me.entityID = entityID
			Me.username = username
			Me.psw = psw
			Me.ReturnType = ReturnType
		End Sub
	End Class


	''' <summary>
	''' Reply for GetCategoryImages; Body receives the GetCategoryImagesResponse element.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
	Public Class GetCategoryImagesResponse
		
		<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx", Name:="GetCategoryImagesResponse", Order:=0)>  _
		Public Body As GetCategoryImagesResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As GetCategoryImagesResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class

End Namespace
