' Reshapes monthly stock figures for display. History.Retrieve copies each Datapoint from
' Data.Retrieve into a wide HistoryPoint, and Fake builds three months of random HistoryPoints.
' The Convert functions turn wide rows into long HistoryPointPivot rows, one per date, category
' and measure. Index is fixed per measure, so rows built from HistoryPoint and rows built from
' Datapoint lists sort alike.
Imports Newtonsoft.Json

Namespace Stock.Forecasting
    ''' <summary>
    ''' One wide row per date, holding units, value and profit for sales and units and value for
    ''' purchases; only Fake fills DatumString, with the month name and year.
    ''' </summary>
    Public Class HistoryPoint
        Public Property StockNo As Integer
        Public Property Datum As Date
        Public Property DatumString As String
        Public Property Sales_Units As Decimal
        Public Property Sales_Value As Decimal
        Public Property Sales_Profit As Decimal
        Public Property Purchase_Units As Decimal
        Public Property Purchase_Value As Decimal
    End Class

    ''' <summary>
    ''' One long-form row: Cat is "Purchase" or "Sales", Name is "Units", "Value" or "Profit", and
    ''' Index runs 0 to 4 in that order, so sorting on Index keeps the measures in a stable order.
    ''' </summary>
    Public Class HistoryPointPivot
        Public Property Datum As Date
        Public Property Name As String
        Public Property Cat As String
        Public Property Value As Decimal
        Public Property Index As Integer

        ''' <summary>
        ''' The argument order is date, category, name, value, index, which differs from the
        ''' property order, so callers pass cat before n.
        ''' </summary>
        Public Shared Function Make(d As Date, cat As String, n As String, v As Decimal, idx As Integer) As HistoryPointPivot
            Dim hp = New HistoryPointPivot()
            hp.Datum = d
            hp.Name = n
            hp.Value = v
            hp.Cat = cat
            hp.Index = idx

            Return hp
        End Function

    End Class

    Public Class History
        ''' <summary>
        ''' Passes stockno, the optional warehouse and the fixed arguments shown to Data.Retrieve.
        ''' It then copies the date and the five figures of each returned Datapoint into a new
        ''' HistoryPoint, keeping the returned order.
        ''' </summary>
        Public Shared Function Retrieve(ddx As MelreDorContext, stockno As Integer, Optional warehouseno As Integer? = Nothing) As ComponentModel.BindingList(Of HistoryPoint)
            Dim l As DatapointList = Data.Retrieve(ddx, stockno, 12, warehouseno, True, True, Nothing)

            Dim ll As New ComponentModel.BindingList(Of HistoryPoint)

            Dim hp As HistoryPoint

            For Each p As Datapoint In l
                hp = New HistoryPoint()
                hp.Datum = p.Datum
                hp.Sales_Value = p.Sales_Value
                hp.Sales_Units = p.Sales_Units
                hp.Sales_Profit = p.Sales_Profit
                hp.Purchase_Units = p.Purchase_Units
                hp.Purchase_Value = p.Purchase_Value
                ll.Add(hp)
            Next

            Return ll
        End Function

        Public Shared Function Fake() As ComponentModel.BindingList(Of HistoryPoint)
            Dim ll As New ComponentModel.BindingList(Of HistoryPoint)
            Dim rand As New Random()
            Dim hp As HistoryPoint

            hp = New HistoryPoint()
            ' The three points are the first day of this month and of the two months before it.
            ' DateSerial rolls a month of 0 or -1 back into the previous year, so in January the
            ' second point falls in December of last year.
            hp.Datum = DateSerial(Date.Today.Year, Date.Today.Month, 1)
            hp.DatumString = hp.Datum.ToString("MMMM yyyy")
            ' Random.Next excludes its upper bound, so units fall in 1 to 99 and each later figure
            ' is a product of such draws.
            hp.Sales_Units = rand.Next(1, 100)
            hp.Sales_Value = hp.Sales_Units * rand.Next(1, 100)
            hp.Sales_Profit = hp.Sales_Value * rand.Next(1, 100)
            hp.Purchase_Units = rand.Next(1, 100)
            hp.Purchase_Value = hp.Sales_Units * rand.Next(1, 100)
            ll.Add(hp)

            hp = New HistoryPoint()
            hp.Datum = DateSerial(Date.Today.Year, Date.Today.Month - 1, 1)
            hp.DatumString = hp.Datum.ToString("MMMM yyyy")
            hp.Sales_Units = rand.Next(1, 100)
            hp.Sales_Value = hp.Sales_Units * rand.Next(1, 100)
            hp.Sales_Profit = hp.Sales_Value * rand.Next(1, 100)
            hp.Purchase_Units = rand.Next(1, 100)
            hp.Purchase_Value = hp.Sales_Units * rand.Next(1, 100)
            ll.Add(hp)

            hp = New HistoryPoint()
            hp.Datum = DateSerial(Date.Today.Year, Date.Today.Month - 2, 1)
            hp.DatumString = hp.Datum.ToString("MMMM yyyy")
            hp.Sales_Units = rand.Next(1, 100)
            hp.Sales_Value = hp.Sales_Units * rand.Next(1, 100)
            hp.Sales_Profit = hp.Sales_Value * rand.Next(1, 100)
            hp.Purchase_Units = rand.Next(1, 100)
            hp.Purchase_Value = hp.Sales_Units * rand.Next(1, 100)
            ll.Add(hp)

            Return ll
        End Function

        ''' <summary>
        ''' Each HistoryPoint yields two rows when showvalue is False: purchase units and sales
        ''' units, at indexes 0 and 2. It yields five rows when showvalue is True. Hidden measures
        ''' leave gaps in Index rather than renumbering.
        ''' </summary>
        Public Shared Function ConvertToHistoryPointPivot(ll As ComponentModel.BindingList(Of HistoryPoint), showvalue As Boolean) As ComponentModel.BindingList(Of HistoryPointPivot)
            Dim l As New ComponentModel.BindingList(Of HistoryPointPivot)

            For Each hp As HistoryPoint In ll
                l.Add(HistoryPointPivot.Make(hp.Datum, "Purchase", "Units", hp.Purchase_Units, 0))
                If showvalue Then l.Add(HistoryPointPivot.Make(hp.Datum, "Purchase", "Value", hp.Purchase_Value, 1))
                l.Add(HistoryPointPivot.Make(hp.Datum, "Sales", "Units", hp.Sales_Units, 2))
                If showvalue Then l.Add(HistoryPointPivot.Make(hp.Datum, "Sales", "Value", hp.Sales_Value, 3))
                If showvalue Then l.Add(HistoryPointPivot.Make(hp.Datum, "Sales", "Profit", hp.Sales_Profit, 4))
            Next

            Return l
        End Function

        ''' <summary>
        ''' Sales rows only, read straight from Datapoint; indexes 2 to 4 match the sales rows of
        ''' ConvertToHistoryPointPivot.
        ''' </summary>
        Public Shared Function ConvertToHistoryPointPivotSales(ll As List(Of Datapoint), showvalue As Boolean) As ComponentModel.BindingList(Of HistoryPointPivot)
            Dim l As New ComponentModel.BindingList(Of HistoryPointPivot)

            For Each hp As Datapoint In ll
                l.Add(HistoryPointPivot.Make(hp.Datum, "Sales", "Units", hp.Sales_Units, 2))
                If showvalue Then l.Add(HistoryPointPivot.Make(hp.Datum, "Sales", "Value", hp.Sales_Value, 3))
                If showvalue Then l.Add(HistoryPointPivot.Make(hp.Datum, "Sales", "Profit", hp.Sales_Profit, 4))
            Next

            Return l
        End Function

    End Class


End Namespace
