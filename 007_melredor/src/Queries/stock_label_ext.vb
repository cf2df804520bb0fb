' Builds lists of stock label rows from several sources: a stock master, lookup rows, a list of
' stock numbers, sales orders, production runs, warehouse transfers, goods receipts and stock
' lots. Each source goes through getlabelrows, which reads at most one label row per stock number,
' sets its print count and expands it with MultiplyByCount. The source overloads then fill in lot,
' barcode, quantity and receipt fields on the rows that come back. Several overloads wrap their
' loop in BeginSave and EndSave on the context. The offset helpers put blank rows with stock
' number zero ahead of the real rows.
Imports FirebirdSql.Data.FirebirdClient
Imports System.Collections.Generic

Imports melredor.Stock
Imports AppCore

Namespace Queries
Public Class stock_label_ext
    Inherits stock_label

    ''' <summary>
    ''' Cache for Images; Nothing means the images have not been loaded yet.
    ''' </summary>
    Private _images As List(Of Common.C_Document_Image) = Nothing
    Public ReadOnly Property Images As List(Of Common.C_Document_Image)
        Get
            If _images Is Nothing Then
                ' Without a context nothing is cached, so a later read tries again.
                If _ddx Is Nothing Then Return Nothing
                _images = New List(Of Common.C_Document_Image)
                ' Once built, the cached list is never refreshed. Each document is loaded before
                ' its is_image check, and documents that are not images are left out.
                For Each img As Stock_Image In _ddx.AllWhereProp(Of Stock_Image)("stockno", Me.stockno)
                    img.loadDocimg()
                    If img.Docimg.is_image Then
                        _images.Add(img.Docimg)
                    End If
                Next
            End If
            Return _images
        End Get
    End Property

 
    Public Property LotBarcode As String
    Public Property LotReference As String
    Public Property LotExpiry As DateTime
    Public Property ArrivedQty As Decimal

    Public Property GRN_Item_Description As String
    Public Property GRN_Supplier_Code As String
    Public Property GRN_Supplier_Invoice_Date As DateTime
    Public Property GRNno As Integer? = Nothing
    Private _selected As Boolean
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            _selected = value
            ' Raises a change notification so listeners see the selection change.
            Me.PropertyHasChanged("Selected")
        End Set
    End Property

    ''' <summary>
    ''' Gives one label for the stock item, or an empty list if no label row exists.
    ''' </summary>
    Public Shared Function from(ByVal ddx As MelreDorContext, ByVal stm As melredor.Stock.Stmaster) As List(Of stock_label_ext)
        Return getlabelrows(ddx, stm.stockno, 1)
    End Function

    ''' <summary>
    ''' Only the first row of the query is used. With print_qty 3 the result holds the same object
    ''' three times, and if no row is found the result is empty.
    ''' </summary>
    Private Shared Function getlabelrows(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal print_qty As Integer, Optional ByVal print_price As Boolean? = Nothing) As List(Of stock_label_ext)
        Dim outlist As New List(Of stock_label_ext)
        Dim q As New MelreDorQuery(Of stock_label_ext)(ddx)
        q.AddWhere("stockno", stockno)
        q.Run(1, 1)
        If q.List.Count > 0 Then
            Dim i As stock_label_ext = q.List(0)
            i.labels_to_print = print_qty
            ' When print_price is Nothing, the row keeps its stored price setting.
            If print_price IsNot Nothing Then
                i.label_print_price = print_price
            End If
            outlist.Add(i)
        End If
        Return MultiplyByCount(outlist)
    End Function
    ''' <summary>
    ''' Lookups with no stock number, or with a count of zero or less, add no rows.
    ''' </summary>
    Public Shared Function from(ByVal ddx As MelreDorContext, ByVal lookup As IList(Of stock_label_lookup)) As List(Of stock_label_ext)
        Dim outlist As New List(Of stock_label_ext)

        ddx.BeginSave()
        For Each i As stock_label_lookup In lookup
            If Not i.stockno Is Nothing Then
                If i.labels_to_print > 0 Then
                    outlist.AddRange(getlabelrows(ddx, i.stockno, i.labels_to_print, i.label_print_price))
                End If
            End If
        Next
        ddx.EndSave()

        Return outlist
    End Function
    ''' <summary>
    ''' One label per stock number, so a number listed twice gives two rows.
    ''' </summary>
    Public Shared Function fromStockNoList(ByVal ddx As MelreDorContext, ByVal stocknos As List(Of Integer)) As List(Of stock_label_ext)
        Dim outlist As New List(Of stock_label_ext)

        ddx.BeginSave()
        For Each i As Integer In stocknos
            outlist.AddRange(getlabelrows(ddx, i, 1))
        Next
        ddx.EndSave()

        Return outlist
    End Function
    ''' <summary>
    ''' Details are loaded before the loop, and each line with a stock number gives one label
    ''' whatever its quantity.
    ''' </summary>
    Public Shared Function from(ByVal ddx As MelreDorContext, ByVal so As melredor.Quote.Qu_Sales_Order) As List(Of stock_label_ext)
        Dim outlist As New List(Of stock_label_ext)

        ddx.BeginSave()
        so.Details.Load()
        For Each i As melredor.Quote.Qu_Sales_Order_Detail In so.Details
            If i.stockno Is Nothing Then Continue For
            outlist.AddRange(getlabelrows(ddx, i.stockno, 1))
        Next
        ddx.EndSave()

        Return outlist
    End Function
    Public Shared Function from(ByVal ddx As MelreDorContext, ByVal so As melredor.Stock.St_Bom_Production_Run) As List(Of stock_label_ext)
        ' For a break-up, each component gets one row and its count is set afterwards to the
        ' component quantity, so the list is not expanded again. Convert.ToInt32 rounds to the
        ' nearest even number, so 2.5 becomes 2.
        If so.IsBreakUp Then
            Dim outlist As New List(Of stock_label_ext)
            so.Components.Load()
            For Each i As St_Bom_Production_Run_Component In so.Components
                Dim templ As List(Of stock_label_ext) = getlabelrows(ddx, i.stockno, 1)

                For Each j As stock_label_ext In templ
                    j.labels_to_print = Convert.ToInt32(i.quantity)
                Next

                outlist.AddRange(templ)
            Next

            Return outlist
        End If

        Dim outlist2 As List(Of stock_label_ext)
        ' If the run is not a break-up, one label is made for the produced item.
        outlist2 = getlabelrows(ddx, so.stockno, 1)

        ' Lot fields are filled only when the run has a lot reference; the lot is found or created
        ' from the stock number, that reference and the item's supplier.
        If Not String.IsNullOrEmpty(so.lot_reference) Then
            '+ LotBarcode
            Dim l As Stock_Lot = Stock_Lot.FindOrCreate(ddx, so.stockno, so.lot_reference, so.Stock.supplierno)
            For Each i As stock_label_ext In outlist2
                i.LotReference = l.lot_reference
                ' A lot with no expiry date shows today's date.
                i.LotExpiry = Utils.coalesce(l.expiry_date, DateTime.Today)

                Dim productBarcode = String.Format("LB{0}", l.lotno)
                Dim mlp As St_Multiple_Barcode = Nothing
                Try
                    ' Barcode is "LB" plus the lot number, so lot 42 gives "LB42". If Create
                    ' throws a DatabaseException, the existing barcode for this lot is used.
                    mlp = Stock.St_Multiple_Barcode.Create(ddx, so.stockno, so.unitno, productBarcode)
                    mlp.quantity = 1
                    mlp.lotno = l.lotno
                    ddx.Save(mlp)
                Catch ex As DatabaseException
                    mlp = Nothing 'should already exist, presumably
                    ' Among the item's barcodes, the last one tied to this lot wins. If none
                    ' matches, mlp stays Nothing and LotBarcode is left unchanged.
                    For Each m As St_Multiple_Barcode In St_Multiple_Barcode.FindAllByStockno(ddx, so.stockno)
                        If Not m.lotno Is Nothing Then
                            If m.lotno = l.lotno Then
                                mlp = m
                            End If
                        End If
                    Next
                End Try
                If Not mlp Is Nothing Then
                    i.LotBarcode = mlp.barcode
                End If
            Next
        End If

        Return outlist2
    End Function
    Public Shared Function from(ByVal ddx As MelreDorContext, ByVal wto As Stock.Stock_Wh_Transfer_Order) As List(Of stock_label_ext)
        Dim outlist As New List(Of stock_label_ext)

        wto.Details.Load(ddx)
        For Each wtoi As Stock.Stock_Wh_Transfer_Order_Detail In wto.Details
            If Not wtoi.stockno Is Nothing Then

                Dim labelRows As List(Of stock_label_ext) = melredor.Queries.stock_label_ext.getlabelrows(ddx, wtoi.stockno, 1)
                For Each i As stock_label_ext In labelRows
                    If Not wtoi.lotno Is Nothing Then
                        ' The lot is loaded again for each row of the line before its reference
                        ' and expiry are copied.
                        wtoi.loadLot()
                        i.LotReference = wtoi.Lot.lot_reference
                        i.LotExpiry = Utils.coalesce(wtoi.Lot.expiry_date, DateTime.Today)
                    End If

                    ' The stock item's own count replaces the row's when it has one. A zero count
                    ' keeps the value set by getlabelrows.
                    If wtoi.Stock.labels_to_print <> 0 Then
                        i.labels_to_print = wtoi.Stock.labels_to_print
                    End If

                    If wto.is_sent Then
                        i.ArrivedQty = wtoi.quantity_received
                    Else
                        i.ArrivedQty = wtoi.quantity_sent
                    End If

                    i.GRN_Item_Description = wtoi.description

                    outlist.Add(i)
                Next
            End If
        Next
        Return outlist
    End Function

    ''' <summary>
    ''' The count on each receipt line replaces the count of 1 after expansion, so each line gives
    ''' one row that carries its LabelCount.
    ''' </summary>
    Public Shared Function from(ByVal ddx As MelreDorContext, ByVal grv As melredor.Stock.St_Goods_Receiving) As List(Of stock_label_ext)
        Dim outlist As New List(Of stock_label_ext)

        grv.Details.Load(ddx)
        For Each grvi As Stock.St_Goods_Receiving_Detail In grv.Details
            If Not grvi.stockno Is Nothing Then

                Dim labelRows As List(Of stock_label_ext) = melredor.Queries.stock_label_ext.getlabelrows(ddx, grvi.stockno, 1)
                For Each i As stock_label_ext In labelRows
                    If Not grvi.lotno Is Nothing Then
                        grvi.loadLot()
                        i.LotReference = grvi.Lot.lot_reference
                        i.LotExpiry = Utils.coalesce(grvi.Lot.expiry_date, DateTime.Today)
                        ' The lot's barcode is copied only when the line has a lot and that lot
                        ' has a barcode record.
                        If Not grvi.LotMPLU Is Nothing Then
                            i.LotBarcode = grvi.LotMPLU.barcode
                        End If
                    End If

                    i.lastgrvno = grv.grvno
                    i.supplier_docno = grv.supplier_docno
                    i.labels_to_print = grvi.LabelCount
                    i.ArrivedQty = grvi.quantity_arrived
                    i.GRN_Item_Description = grvi.description
                    ' The supplier code is read only when the receipt names a supplier.
                    If Not grv.supplierno Is Nothing Then
                        i.GRN_Supplier_Code = grv.Supplier.crcode
                    End If
                    i.GRN_Supplier_Invoice_Date = grv.supplier_invoice_date
                    i.GRNno = grv.grvno
                    outlist.Add(i)
                Next
            End If
        Next
        Return outlist
    End Function

    Public Shared Function from(ByVal ddx As MelreDorContext, ByVal row As Stock_Lot) As List(Of stock_label_ext)
        Dim outlist As New List(Of stock_label_ext)

        'Also like a GRN line but indicates lot expiry
        Dim rawlist As List(Of stock_label_ext) = melredor.Queries.stock_label_ext.getlabelrows(ddx, row.stockno, 1)
        For Each i As stock_label_ext In rawlist
            i.LotReference = row.lot_reference
            i.LotExpiry = Utils.coalesce(row.expiry_date, DateTime.Today)

            ' The item's barcodes are read again for each row, and the last one whose lot matches
            ' this lot is used.
            Dim mplist As MelreDorBindingList(Of St_Multiple_Barcode) = St_Multiple_Barcode.FindAllByStockno(ddx, row.stockno)
            For Each m As St_Multiple_Barcode In mplist
                If Not m.lotno Is Nothing Then
                    If m.lotno = row.lotno Then
                        i.LotBarcode = m.barcode
                    End If
                End If
            Next

            outlist.Add(i)
        Next

        Return outlist
    End Function

    ''' <summary>
    ''' Counts of 2 and 0 give two entries for the first row and none for the second. A count of
    ''' Nothing counts as zero. Repeated entries are one object, so a change to one shows in all of
    ''' them.
    ''' </summary>
    Public Shared Function MultiplyByCount(ByVal inlist As List(Of stock_label_ext)) As List(Of stock_label_ext)
        Dim outlist As New List(Of stock_label_ext)
        For Each i As stock_label_ext In inlist
            For j As Integer = 1 To i.labels_to_print.GetValueOrDefault(0)
                outlist.Add(i)
            Next
        Next
        Return outlist
    End Function

    ''' <summary>
    ''' Changes the given list in place. Each blank row goes in at the front, so an offset of 2 adds
    ''' two blank rows before the first real row, and an offset of zero or less adds none.
    ''' </summary>
    Public Shared Sub AddOffsetEntries(ByRef inlist As IList(Of stock_label_ext), ByVal offset As Integer)
        For i As Integer = 1 To offset
            Dim l1 As New stock_label_ext
            l1.stockno = 0
            inlist.Insert(0, l1)
        Next
    End Sub
    ''' <summary>
    ''' Works like AddOffsetEntries but builds a new list and leaves inlist as it was.
    ''' </summary>
    Public Shared Function WithOffsetEntries(ByRef inlist As IList(Of stock_label_ext), ByVal offset As Integer) As List(Of stock_label_ext)
        Dim outlist As New List(Of stock_label_ext)
        For i As Integer = 1 To offset
            Dim l1 As New stock_label_ext
            l1.stockno = 0
            outlist.Insert(0, l1)
        Next
        outlist.AddRange(inlist)
        Return outlist
    End Function


End Class
End Namespace
