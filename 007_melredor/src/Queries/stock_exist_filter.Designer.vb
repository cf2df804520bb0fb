Option Explicit On

Imports System.Xml.Linq
Imports melredor.Base
Imports System.Runtime.Serialization

Namespace Queries

	Partial Public Class stock_exist_filter
		Inherits DDBaseGeneric(Of stock_exist_filter)

		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim Fields As New Dictionary(Of String, Type)(6)
			Fields("stockno") = GetType(Integer?)
			Fields("has_salesorder") = GetType(Integer?)
			Fields("has_stdetail") = GetType(Integer?)
			Fields("has_jobdetail") = GetType(Integer?)
			Fields("has_purchaseorder") = GetType(Integer?)
			Fields("has_invoice") = GetType(Integer?)
			Return Fields
		End Function

		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			Dim objValue As Object = Nothing
			If dict.TryGetValue("stockno", objValue) Then
				If objValue Is DBNull.Value Then
					_stockno = Nothing
				Else
					Me._stockno = DirectCast(objValue, System.Nullable(Of Integer))
				End If
			End If
			If dict.TryGetValue("has_salesorder", objValue) Then
				If objValue Is DBNull.Value Then
					_has_salesorder = Nothing
				Else
					Me._has_salesorder = DirectCast(objValue, System.Nullable(Of Integer))
				End If
			End If
			If dict.TryGetValue("has_stdetail", objValue) Then
				If objValue Is DBNull.Value Then
					_has_stdetail = Nothing
				Else
					Me._has_stdetail = DirectCast(objValue, System.Nullable(Of Integer))
				End If
			End If
			If dict.TryGetValue("has_jobdetail", objValue) Then
				If objValue Is DBNull.Value Then
					_has_jobdetail = Nothing
				Else
					Me._has_jobdetail = DirectCast(objValue, System.Nullable(Of Integer))
				End If
			End If
			If dict.TryGetValue("has_purchaseorder", objValue) Then
				If objValue Is DBNull.Value Then
					_has_purchaseorder = Nothing
				Else
					Me._has_purchaseorder = DirectCast(objValue, System.Nullable(Of Integer))
				End If
			End If
			If dict.TryGetValue("has_invoice", objValue) Then
				If objValue Is DBNull.Value Then
					_has_invoice = Nothing
				Else
					Me._has_invoice = DirectCast(objValue, System.Nullable(Of Integer))
				End If
			End If
		End Sub
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim dict As New Dictionary(Of String, Object)(6)
			dict("stockno") = _stockno
			dict("has_salesorder") = _has_salesorder
			dict("has_stdetail") = _has_stdetail
			dict("has_jobdetail") = _has_jobdetail
			dict("has_purchaseorder") = _has_purchaseorder
			dict("has_invoice") = _has_invoice
			Return dict
		End Function

		Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim idx As Integer = 0
			If colidx.TryGetValue("stockno", idx) Then
				If reader.IsDBNull(idx) Then
					_stockno = Nothing
				Else
					_stockno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("has_salesorder", idx) Then
				If reader.IsDBNull(idx) Then
					_has_salesorder = Nothing
				Else
					_has_salesorder = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("has_stdetail", idx) Then
				If reader.IsDBNull(idx) Then
					_has_stdetail = Nothing
				Else
					_has_stdetail = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("has_jobdetail", idx) Then
				If reader.IsDBNull(idx) Then
					_has_jobdetail = Nothing
				Else
					_has_jobdetail = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("has_purchaseorder", idx) Then
				If reader.IsDBNull(idx) Then
					_has_purchaseorder = Nothing
				Else
					_has_purchaseorder = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("has_invoice", idx) Then
				If reader.IsDBNull(idx) Then
					_has_invoice = Nothing
				Else
					_has_invoice = reader.GetInt32(idx)
				End If
			End If
		End Sub


		Private _stockno As System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property stockno() As System.Nullable(Of Integer)
			Get
				Return Me._stockno
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If Me._stockno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._stockno) Then
					changed = True
				End If
				If changed Then
					Me._stockno = value
					PropertyHasChanged("stockno")
				End If
			End Set
		End Property

		Private _has_salesorder As System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property has_salesorder() As System.Nullable(Of Integer)
			Get
				Return Me._has_salesorder
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If Me._has_salesorder.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._has_salesorder) Then
					changed = True
				End If
				If changed Then
					Me._has_salesorder = value
					PropertyHasChanged("has_salesorder")
				End If
			End Set
		End Property

		Private _has_stdetail As System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property has_stdetail() As System.Nullable(Of Integer)
			Get
				Return Me._has_stdetail
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If Me._has_stdetail.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._has_stdetail) Then
					changed = True
				End If
				If changed Then
					Me._has_stdetail = value
					PropertyHasChanged("has_stdetail")
				End If
			End Set
		End Property

		Private _has_jobdetail As System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property has_jobdetail() As System.Nullable(Of Integer)
			Get
				Return Me._has_jobdetail
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If Me._has_jobdetail.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._has_jobdetail) Then
					changed = True
				End If
				If changed Then
					Me._has_jobdetail = value
					PropertyHasChanged("has_jobdetail")
				End If
			End Set
		End Property

		Private _has_purchaseorder As System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property has_purchaseorder() As System.Nullable(Of Integer)
			Get
				Return Me._has_purchaseorder
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If Me._has_purchaseorder.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._has_purchaseorder) Then
					changed = True
				End If
				If changed Then
					Me._has_purchaseorder = value
					PropertyHasChanged("has_purchaseorder")
				End If
			End Set
		End Property

		Private _has_invoice As System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property has_invoice() As System.Nullable(Of Integer)
			Get
				Return Me._has_invoice
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If Me._has_invoice.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(Me._has_invoice) Then
					changed = True
				End If
				If changed Then
					Me._has_invoice = value
					PropertyHasChanged("has_invoice")
				End If
			End Set
		End Property



#Region " Queries Interop "

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public ReadOnly Property __qhash() As String
			Get
				Return "dc48d1a72b0e83609f03fb274b93643116ce3ea4"
			End Get
		End Property

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table() As String
			Get
				Return Nothing
			End Get
		End Property

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return Nothing
			End Get
			Set(ByVal value As Object)
			End Set
		End Property

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return ""
			End Get
		End Property

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __SQL_Select_All() As String
			Get
				Dim x = <sql><![CDATA[select
stockno,
coalesce((select 1 FROM QU_SALES_ORDER_DETAIL WHERE STOCKNO = stmaster.stockno rows 1),0) as has_salesorder,
coalesce((select 1 FROM STDETAIL WHERE STOCKNO = stmaster.stockno rows 1),0) as has_stdetail,
coalesce((select 1 FROM JOBDETAILS WHERE STOCKNO = stmaster.stockno rows 1),0) as has_jobdetail,
coalesce((select 1 FROM ST_ORDER_DETAIL WHERE STOCKNO = stmaster.stockno rows 1),0) as has_purchaseorder,
coalesce((select 1 FROM INV_INVOICE_DETAIL WHERE STOCKNO = stmaster.stockno rows 1),0) as has_invoice
from
stmaster
]]></sql>
				Return x.Value
			End Get
		End Property

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __SQL_Count_All() As String
			Get
				Dim x = <sql><![CDATA[SELECT count(*) FROM (select
stockno,
coalesce((select 1 FROM QU_SALES_ORDER_DETAIL WHERE STOCKNO = stmaster.stockno rows 1),0) as has_salesorder,
coalesce((select 1 FROM STDETAIL WHERE STOCKNO = stmaster.stockno rows 1),0) as has_stdetail,
coalesce((select 1 FROM JOBDETAILS WHERE STOCKNO = stmaster.stockno rows 1),0) as has_jobdetail,
coalesce((select 1 FROM ST_ORDER_DETAIL WHERE STOCKNO = stmaster.stockno rows 1),0) as has_purchaseorder,
coalesce((select 1 FROM INV_INVOICE_DETAIL WHERE STOCKNO = stmaster.stockno rows 1),0) as has_invoice
from
stmaster
)]]></sql>
				Return x.Value
			End Get
		End Property

#End Region

	End Class
End Namespace
