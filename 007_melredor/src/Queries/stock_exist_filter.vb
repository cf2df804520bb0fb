' Fetches the stock_exist_filter row for one stock number, or builds a default whose five has_
' flags are all -1 when no row matches.
Option Explicit On
Option Strict On

Namespace Queries


	Partial Public Class stock_exist_filter


		Public Shared Function ForStockNo(ByVal ddx As MelreDorContext, ByVal stockno As Integer) As stock_exist_filter
			' layer the special criteria
			Dim q As New stock_exist_filter_qry(ddx)
			q._advanced_mode = True
			q.AddWhere("stmaster.stockno", stockno)
			q.Run()
			' When several rows match, only the first is returned.
			If q.List.Count > 0 Then
				Return q.List(0)
			Else
				Return DefaultStockExistFilter(stockno)
			End If
		End Function
		''' <summary>
		''' Needs no context, so the fallback can be built without querying.
		''' </summary>
		Public Shared Function DefaultStockExistFilter(ByVal stockno As Integer) As stock_exist_filter
			Dim neuobj As New stock_exist_filter
			neuobj.stockno = stockno
			neuobj.has_salesorder = -1
			neuobj.has_stdetail = -1
			neuobj.has_jobdetail = -1
			neuobj.has_purchaseorder = -1
			neuobj.has_invoice = -1
			Return neuobj
		End Function


	End Class
End Namespace
