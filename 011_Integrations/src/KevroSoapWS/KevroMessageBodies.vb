Imports System
Imports System.Runtime.Serialization
Imports System.ServiceModel

' Request and reply bodies of the Kevro StockFeed SOAP operations that KevroSoapWS.vb and
' Reference.vb wrap, in the same data-contract form as their sibling bodies.
Namespace KevroSoapWS

	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class GetFeedByEntityIDRequestBody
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
	End Class

	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class GetFeedByEntityIDAndStockCodeRequestBody
		Inherits Object
		<System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
		Public entityID As Integer
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public username As String
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public psw As String
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
		Public StockCode As String
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
		Public ReturnType As String
		Public Sub New()
			MyBase.New
		End Sub
	End Class

	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class GetFeedByEntityIDAndStockCodeResponseBody
		Inherits Object
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public GetFeedByEntityIDAndStockCodeResult As Response
		Public Sub New()
			MyBase.New
		End Sub
	End Class

	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://wslive.kevro.co.za/StockFeed.asmx")>  _
	Public Class GetImagesByEntityIDAndStockHeaderIDRequestBody
		Inherits Object
		<System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
		Public entityID As Integer
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public username As String
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public psw As String
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
		Public StockHeaderID As String
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
		Public ReturnType As String
		Public Sub New()
			MyBase.New
		End Sub
	End Class

End Namespace
