' Validates the serial rows of a transfer line and provides the binding list that holds them,
' linked to their line through "detailno". StockChangeItem carries a stock, warehouse and lot
' number and builds a combined key from them.
Imports melredor.DD
Imports AppCore
Namespace Stock
Public Class Stock_Wh_Transfer_Serial
    Inherits Global.melredor.DD.Stock.Stock_Wh_Transfer_Serial
    Implements IDetailObject(Of Stock_Wh_Transfer_Order_Detail)


    Public Sub setParent(ob As Stock_Wh_Transfer_Order_Detail) Implements IDetailObject(Of Stock_Wh_Transfer_Order_Detail).setParent
        setDetail(ob)
    End Sub

    Public Function isValid() As Boolean
        ClearErrors()
        ' Blank or whitespace-only serials always fail, whatever the strict setting.
        If String.IsNullOrWhiteSpace(serial) Then
            SetColumnError("serial", "Empty")
            Return False
        End If
        ' In strict serial mode, a serial must already exist for the item whenever the line sends
        ' a positive quantity. If the parent line is not loaded, validation fails without setting
        ' any error.
        If _ddx.Config.Stock_Serial_Strict Then
            If isloadedDetail() Then
                If Detail.quantity_sent > 0 Then
                    If Not St_Serial_Number.SerialExists(_ddx, Detail.stockno, serial) Then
                        SetColumnError("serial", "Serial Number Does Not Exist")
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        End If
        Return True
    End Function
End Class

Public Class propWTSerial
    Inherits MelreDorDetailBindingList(Of Stock_Wh_Transfer_Order_Detail, Stock_Wh_Transfer_Serial)
    Public Sub New(stm As Stock_Wh_Transfer_Order_Detail)
        MyBase.New("detailno", stm, Nothing)
    End Sub
End Class

Public Class StockChangeItem
    Public StockNo As Integer
    Public WarehouseNo As Integer?
    Public LotNo As Integer?

    Public Function Ident() As String
        ' The key is built from the stock, warehouse and lot numbers together, via
        ' Utils.cachekeybuild.
        Return Utils.cachekeybuild(StockNo, WarehouseNo, LotNo)
    End Function
End Class
End Namespace
