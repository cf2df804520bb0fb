Imports melredor.Stock
Namespace Stock
''' <summary>
''' Merges another item into the item given to the constructor. References move from the old stockno
''' to the kept item's stockno and main unit, the old item is deleted, and its supplier codes are
''' then copied across.
''' </summary>
Public Class StockItemMerge
    Private _item As Stmaster
    Public Sub New(ByVal main As Stmaster)
        _item = main
    End Sub

    Public Sub Merge(ByVal ddx As MelreDorContext, ByVal stockno As Integer)
        Dim old = ddx.Load(Of Stmaster)(stockno)
        old.Suppliers.Load()
        old.loadMain_Unit()
        _item.loadMain_Unit()
        old.getPriceUnits()

        'Rules
        'Most aspects of the new item remain the same, only linked things are changed to the new item (docs, documents etc)
        'Execption to this is Min stock level, Max, Stock Item supplier details.

        If _item.Main_Unit.unit_quantity <> old.Main_Unit.unit_quantity Then
            ' Every moved line is given the kept item's main unit, so the unit quantities must
            ' match or the quantities on moved lines would stand for different stock amounts.
            Throw New InvalidBizException(String.Format("Item {0} can't be merged because the main unit quantities differ", old.stcode))
        End If

        ' Only single-unit items can be merged, because all moved lines get the kept item's main
        ' unit whatever unit they used before.
        If old.Units.Count > 1 Then
            Throw New InvalidBizException(String.Format("Item {0} can't be merged because multiple units not supported", old.stcode))
        End If

        'Works when using main units only.


        Dim vars = New With {.stockno_old = old.stockno, .stockno_new = _item.stockno, .stockunitno = _item.main_unitno}

        ' Sets both stockno and the unit column, whose name differs per table and is passed as
        ' unit_colname.
        Dim runsql = Sub(tbl As String, unit_colname As String)
                         ddx.runSQL(String.Format("UPDATE {0} SET stockno=@stockno_new,{1}=@stockunitno where stockno=@stockno_old", tbl, unit_colname), vars)
                     End Sub


        'Copy over images if available in old...
        If (_item.ImageCount() = 0) And (old.ImageCount >= 1) Then
            'Copy images into the system (not linked to anything like tables/fields).
            Dim newdocs = old.getDocImages
            ' Images are copied only when the kept item has none, so the kept item's own images
            ' are never mixed with the old item's.
            Dim updateDocs = _item.getDocImages

            For Each d In newdocs
                Dim newrow = Common.C_Document_Image.fromDocImg(d)
                ddx.Save(newrow)
                updateDocs.Add(newrow)
            Next
            _item.saveDocImages(updateDocs)
        End If

        'change all references in the system to the new item.
        ddx.BeginSave()

        runsql("QU_SALES_ORDER_DETAIL", "STOCK_UNIT")
        runsql("QUOTEDETAIL", "STOCK_UNIT")
        runsql("INV_INVOICE_DETAIL", "STOCK_UNIT")
        runsql("STDETAIL", "UNITNO")
        runsql("INV_CREDITNOTE_DETAIL", "STOCK_UNIT")
        runsql("JOBDETAILS", "STOCK_UNIT")
        runsql("ST_ADJUSTMENT_DETAIL", "UNITNO")
        runsql("ST_RETURN_TO_SUPPLIER_DETAIL", "UNITNO")
        runsql("ST_ORDER_DETAIL", "UNITNO")
        runsql("ST_BOM_PRODUCTION_RUN", "UNITNO")
        runsql("ST_GOODS_RECEIVING_DETAIL", "UNITNO")
        runsql("ST_BOM_PRODUCTION_RUN_COMPONENT", "UNITNO")
        runsql("ST_MULTIPLE_BARCODE", "UNITNO")
        runsql("INV_RECUR_INVOICE_DETAIL", "STOCK_UNIT")
        runsql("ST_BILL_OF_MATERIAL_COMPONENT", "UNITNO")
        runsql("ST_BILL_OF_MATERIAL", "UNITNO")
        runsql("stock_wh_transfer_order_detail", "UNITNO")

        'Following tables not including UNITNO
        'Just using STOCKNO then.
        ddx.runSQL("UPDATE STOCK_TAKE_DETAIL SET stockno=@stockno_new where stockno=@stockno_old", vars)
        ddx.runSQL("UPDATE St_Serial_Number SET stockno=@stockno_new where stockno=@stockno_old", vars)
        ddx.runSQL("UPDATE DB_SERVICEITEMS SET stockno=@stockno_new where stockno=@stockno_old", vars)
        ddx.EndSave()

        ' The old item is deleted in a separate save, only after every reference to it has been
        ' moved.
        ddx.BeginSave()
        'Delete old item
        ddx.Delete(old)
        ddx.EndSave()


        'Now, copy across the supplier details to the new item if they don't already exist.

        For Each Supplier As Stock_Supplier In old.Suppliers
            ' Supplier entries without a supplier item code are not copied.
            If String.IsNullOrEmpty(Supplier.supplier_stcode) Then
                Continue For
            End If

            'Only add the supplier if the supplier doesn't exist in the new item.
            Dim found As Boolean = False
            ' When the kept item already has this supplier, its own entry is kept and the old code
            ' and list price are dropped.
            For Each newsupplier In _item.Suppliers
                If Supplier.supplierno = newsupplier.supplierno Then
                    found = True
                End If
            Next

            If found Then
                Continue For
            End If

            Stock_Supplier.setSupplierList(ddx, _item.stockno, Supplier.supplierno, Supplier.supplier_stcode, Supplier.list_price, Supplier.list_date, Supplier.has_stock)
        Next

    End Sub

    ''' <summary>
    ''' Call after Merge to recompute the kept item's stock levels and values from its merged stock
    ''' detail.
    ''' </summary>
    Public Sub After(ByVal ddx As MelreDorContext)
        _item.Maintenance()
        _item.UpdateStockLevels(ddx)
        _item.Maintenance_RecalcFromStDetail(ddx)
    End Sub

End Class
End Namespace
