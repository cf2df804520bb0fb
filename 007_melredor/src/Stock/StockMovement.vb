' Builds a stock movement report inside a MelreDorContext save scope. Run first collects stock
' numbers. This is either the single FilterStockNo, or every distinct stockno with stdetail rows
' whose STDATE and editdate both fall in the range, optionally for one warehouse. It then loads
' each one as a StockMovementItem and skips nsiitem or labour items. For each remaining item it
' records on-hand quantities at both ends of the range and the editdate-ordered movements, and
' collects the results in Details. Only the two date properties raise PropertyChanged.
Imports AppCore
Imports melredor.Queries

Namespace Stock
Public Class StockMovement
    Inherits MaintenanceBase
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Sub New()

    End Sub


    Private _FromDateTime As Date
    Public Property FromDateTime As Date
        Get
            Return _FromDateTime
        End Get
        Set(ByVal value As Date)
            _FromDateTime = value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("FromDateTime"))
        End Set
    End Property


    Private _ToDateTime As Date
    Public Property ToDateTime As Date
        Get
            Return _ToDateTime
        End Get
        Set(ByVal value As Date)
            _ToDateTime = value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ToDateTime"))
        End Set
    End Property



    ''' <summary>
    ''' When Nothing, the warehouse condition is left out of the stock-number query. The value is
    ''' passed unchanged to the on-hand calculation either way.
    ''' </summary>
    Public Property WarehouseNo As Integer?

    Public Property FilterStockNo As Integer?

    Public Overrides Sub Run(ByVal ddx As MelreDorContext)
        Try
            ' Closed by EndSave after the loop. Any exception rolls back and is rethrown to the
            ' caller.
            ddx.BeginSave(False, False, Nothing, Nothing)

            Dim stocklist As New List(Of Integer)

            ' A set filter bypasses the date query, so that item is reported even if it had no
            ' movements in the range.
            If (FilterStockNo IsNot Nothing) Then
                stocklist.Add(FilterStockNo.Value)

            Else
                ReportProgress(0, "Getting list of items")
                ' The parameter names in this text must match the members of the anonymous object
                ' passed below.
                Dim xsql = <sql>
select stockno from stdetail where STDATE between @FromDateTime and @ToDateTime AND editdate between @FromDateTime and @ToDateTime 
          </sql>.Value.Trim

                If WarehouseNo IsNot Nothing Then
                    xsql += " AND warehouseno = @WarehouseNo"
                End If

                ' Appended last so that the optional warehouse condition stays inside the WHERE
                ' clause.
                xsql += " group by stockno"


                stocklist = ddx.getSQLScalarValuesInteger(xsql, New With {.FromDateTime = FromDateTime, .ToDateTime = ToDateTime, .WarehouseNo = WarehouseNo})

            End If


            ' Cleared so that a repeated Run does not append to the previous results.
            Details.Clear()
            For Each stockno In stocklist
                ' IndexOf gives the right position because the grouped query or the single filter
                ' yields distinct stock numbers.
                ReportTaskProgressNonPerc(stocklist.Count, stocklist.IndexOf(stockno), "")
                Dim StockItem = ddx.Load(Of StockMovementItem)(stockno)

                ' Skipped items are never added to Details.
                If (StockItem.nsiitem Or StockItem.is_labour) Then
                    Continue For

                End If

                ' Both date arguments are the same endpoint. The opening figure is taken at
                ' FromDateTime and the closing figure at ToDateTime.
                StockItem.OpeningOnHand = StockItem.Calculated_InStock_Warehouse(ddx, WarehouseNo, FromDateTime, FromDateTime, Nothing)
                StockItem.ClosingOnHand = StockItem.Calculated_InStock_Warehouse(ddx, WarehouseNo, ToDateTime, ToDateTime, Nothing)

                Dim stq As New stock_detail_lookup_qry(ddx)
                stq._advanced_mode = True
                stq.AddWhere("stdetail.stockno", stockno)
                ' This applies the same two-column range as the listing query: stdate by date,
                ' editdate by date-time.
                stq.AddWhereBetweenDates("stdate", FromDateTime, ToDateTime)
                stq.AddWhereBetweenDateTimes("stdetail.editdate", FromDateTime, ToDateTime)
                stq.AddOrderBy("stdetail.editdate asc")
                stq.Run()
                StockItem.Movements = stq.List

                Details.Add(StockItem)

                ' Checked after the current item is added, so cancelling keeps the partial Details
                ' and still reaches EndSave.
                If CancellationRequested Then
                    Exit For

                End If
            Next

            ddx.EndSave(False)

        Catch ex As Exception
            ' The bare Throw keeps the original stack trace.
            ddx.RollbackTransaction()
            Throw

        End Try
    End Sub

    Public Property Details As New MelreDorBindingList(Of StockMovementItem)

    ''' <summary>
    ''' Extends Stmaster with the report-only quantities and movement rows that Run fills in.
    ''' </summary>
    Public Class StockMovementItem
        Inherits Stmaster


        Public Property OpeningOnHand As Decimal
        Public Property ClosingOnHand As Decimal
        Public Property Movements As New MelreDorBindingList(Of stock_detail_lookup)

    End Class

End Class
End Namespace
