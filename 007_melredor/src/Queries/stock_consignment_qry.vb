Imports melredor.MelreDor

Namespace Queries

''' <summary>
''' Query class for stock_component entity
''' </summary>
Public Class stock_component_qry
    Inherits MelreDorQuery(Of stock_component)

	Sub New(ddx As MelreDorContext)
		MyBase.New(ddx)
		_readonly_fast_mode = True

	End Sub

	''' <summary>
	''' Get all components
	''' </summary>
	Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_component)

		Dim dq As New stock_component_qry(ddx)
		' Run must finish before List is read; each call builds a new query.
		dq.Run()
		Return dq.List

	End Function


End Class

''' <summary>
''' Query class for stock_consignment entity
''' </summary>
Public Class stock_consignment_qry
    Inherits MelreDorQuery(Of stock_consignment)

	Sub New(ddx As MelreDorContext, fromdate As Date?, todate As Date?)
		MyBase.New(ddx)
		_readonly_fast_mode = True
		' Clearing first leaves exactly the two date parameters; either date may be Nothing.
		_query_parameters.Clear()
		_query_parameters.Add("fromdate", fromdate)
		_query_parameters.Add("todate", todate)

	End Sub

End Class


End Namespace
