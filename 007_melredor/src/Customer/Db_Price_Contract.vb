' Holds a price contract and its detail lines in a binding list keyed by pricecontractno. AddItem
' adds stock items without creating duplicates, and any detail change is re-raised as a "Details"
' change on the contract. LoadDescriptions fills each line's display fields from a query joined on
' the detail number.
Imports melredor.Stock

Namespace Customer
Public Class Db_Price_Contract : Inherits DD.Customer.Db_Price_Contract

    Public WithEvents Details As MelreDorDetailBindingList(Of Db_Price_Contract, Db_Price_Contract_Detail)

    Public Sub New()
        Details = New MelreDorDetailBindingList(Of Db_Price_Contract, Db_Price_Contract_Detail)("pricecontractno", Me)
    End Sub

    ''' <summary>
    ''' A new contract needs this call so that Details is prepared through NewMaster.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Details.NewMaster()
    End Sub

    ''' <summary>
    ''' Linear search that skips lines with no stockno and returns the first match, or Nothing.
    ''' </summary>
    Public Function FindItem(ByVal stockno As Integer) As Db_Price_Contract_Detail

        For Each Item In Details
            If Item.stockno Is Nothing = False Then

                If Item.stockno.Value = stockno Then Return Item

            End If

        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the existing line when the stock item is already present, so each item appears at
    ''' most once.
    ''' </summary>
    Public Function AddItem(ddx As MelreDorContext, stm As melredor.Stock.Stmaster) As Db_Price_Contract_Detail

        Dim itm As Db_Price_Contract_Detail = FindItem(stm.stockno)
        If itm Is Nothing Then
            itm = New Db_Price_Contract_Detail
            itm.InitFromStockMaster(ddx, stm)
            itm.setPricecontract(Me)
            Details.Add(itm)
        End If
        Return itm

    End Function


    Private Sub Db_Price_Contract_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged


    End Sub

    Private Sub Details_ItemChanged() Handles Details.ItemChanged
        PropertyHasChanged("Details")
    End Sub

    ''' <summary>
    ''' Matches each query row to the line with the same detail number; lines without a row keep
    ''' their current display values.
    ''' </summary>
    Public Sub LoadDescriptions(ddx As MelreDorContext)
        Dim q As New Queries.customer_price_contract_detail_qry(ddx)

        q.AddWhere("pricecontractno", pricecontractno)
        q.Run()

        For Each ro In q.List

            For Each d In Details
                If d.dbpricecontractdetailno = ro.dbpricecontractdetailno Then
                    d.LoadFromQuery(ro)
                End If
            Next

        Next
    End Sub

End Class
End Namespace
