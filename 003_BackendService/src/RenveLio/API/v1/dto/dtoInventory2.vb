' Data-transfer shapes for warehouse transfers. They cover a transfer header with the sending and
' receiving warehouse names, a request naming a transfer and a scanned barcode, and an item line
' with its requested quantity and stock levels.
Namespace RenveLio.API.v1.dto
Public Class WarehouseTransfer
    Public Property warehousetransferno As Long
    Public Property description As String
    Public Property sending_warehousename As String
    Public Property receiving_warehousename As String
End Class

Public Class WarehouseTransferItemRequest
    Public Property warehousetransferno As Long
    Public Property barcode As String
End Class


Public Class WarehouseTransferItem
    Public Property warehousetransferno As Long
    Public Property stockno As Long
    Public Property warehousetransfer_detailno As Long

    Public Property quantity_requested As Decimal

    Public Property description As String
    Public Property barcode As String
    Public Property itemcode As String

    Public Property sending_warehouselevel As StockWarehouseLevel
    Public Property receiving_warehouselevel As StockWarehouseLevel
    ''' <summary>
    ''' Initialised to an empty list, so levels can be added to a new item without a null check.
    ''' </summary>
    Public Property warehouse_levels As New List(Of StockWarehouseLevel)
End Class

End Namespace
