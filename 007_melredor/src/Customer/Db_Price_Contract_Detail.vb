' Represents a price contract line. Its stored prices sit beside display-only properties (code,
' description, group, unit, VAT name, list price), which are filled from a stock master or from a
' query row. It keeps the exclusive and inclusive unit prices in step through the line's VAT, and
' it exposes markup over the list price.
Imports AppCore

Namespace Customer
Public Class Db_Price_Contract_Detail : Inherits DD.Customer.Db_Price_Contract_Detail
    Implements IDetailObject(Of Db_Price_Contract)

    Public Sub New()
        Selected = False
    End Sub


    Public Sub setParent(ob As Db_Price_Contract) Implements IDetailObject(Of Db_Price_Contract).setParent
        setPricecontract(ob)
    End Sub

    ''' <summary>
    ''' These values are filled only by LoadFromQuery or InitFromStockMaster.
    ''' </summary>
    Public Property ItemCode As String
    Public Property ItemDesription As String
    Public Property StockGroup As String

    Public Property UnitName As String
    Public Property VatName As String
    Public Property Selected As Boolean

    Public Property ListPrice As Decimal

    Public Sub LoadFromQuery(row As Queries.customer_price_contract_detail)
        Me.ItemCode = row.stcode
        Me.ItemDesription = row.description1
        Me.StockGroup = row.stock_group

        Me.UnitName = row.unit_name
        Me.VatName = row.vat_description
        Me.ListPrice = row.supplistprice

    End Sub

    ''' <summary>
    ''' Prices come from the pr10 columns of the item's main unit, and the VAT comes from its sales
    ''' VAT.
    ''' </summary>
    Public Sub InitFromStockMaster(ddx As MelreDorContext, stm As melredor.Stock.Stmaster)

        _ddx = ddx
        stockno = stm.stockno
        unitno = stm.main_unitno
        vatno = stm.vatnosales

        unitprice_exc = stm.Main_Unit.pr10_exc
        unitprice_inc = stm.Main_Unit.pr10_inc


        Me.ItemCode = stm.stcode
        Me.ItemDesription = stm.description1

        Me.UnitName = stm.Main_Unit.unit_name
        Me.VatName = stm.Vatsales.description

        Me.StockGroup = stm.Group.display_text

        Me.ListPrice = stm.supplistprice


    End Sub

    ''' <summary>
    ''' Change events are suspended while the counterpart price is written. This stops the write
    ''' from re-entering the handler and recomputing the edited price from a rounded value.
    ''' </summary>
    Private Sub Db_Price_Contract_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged


        If e.PropertyName = "unitprice_exc" Then
            loadVat(False, False)

            SuspendPropertyChangeEvent()

            unitprice_inc = Vat.InclusiveFromExclusive(unitprice_exc, True, 2)
            ResumePropertyChangeEvent()

        End If

        If e.PropertyName = "unitprice_inc" Then
            loadVat(False, False)

            SuspendPropertyChangeEvent()

            unitprice_exc = Vat.ExclusiveFromInclusive(unitprice_inc, True, 2)
            ResumePropertyChangeEvent()
        End If

    End Sub

    ''' <summary>
    ''' Markup is profit over ListPrice as a percentage: list 80 and exclusive price 100 give 25.00,
    ''' and a zero list price reports 100. The setter reverses this, so list 80 with markup 25 sets
    ''' 100.00. A zero list price leaves the price unchanged. Setting unitprice_exc then updates the
    ''' inclusive price through the change handler.
    ''' </summary>
    Public Property Markup As Decimal
        Get

            Dim cost As Decimal = Utils.SmartRound(ListPrice * 1, 2)
            Dim rate As Decimal
            Dim profit As Decimal = unitprice_exc - cost
            If cost = 0 Then Return 100
            'return markup rounded to 2 places
            rate = Utils.SmartRound((profit / cost) * 100, 2)
            Return rate
        End Get
        Set(value As Decimal)
            Dim cost As Decimal = ListPrice
            If cost = 0 Then Exit Property
            'Markup adjusted to 0-100:
            Dim price As Decimal = (cost * (value + 100)) / 100
            price = Utils.SmartRound(price, 2)
            unitprice_exc = price
        End Set
    End Property

    ''' <summary>
    ''' Returns the first line matching both contract and stock item, or Nothing.
    ''' </summary>
    Public Shared Function Find(ddx As MelreDorContext, pricecontractno As Integer, stockno As Integer) As Db_Price_Contract_Detail
        Dim q As New MelreDorQuery(Of Db_Price_Contract_Detail)(ddx)
        q.AddWhere("pricecontractno", pricecontractno)
        q.AddWhere("stockno", stockno)
        q.Run()
        If q.List.Count > 0 Then Return q.List(0)
        Return Nothing
    End Function

End Class
End Namespace
