' Attaches stock lots to an invoice line and keeps each lot row's resolved lot, quantity and
' validity in step. Typing a lot reference triggers a lookup of the lot for the line's stock item,
' followed by validation. Validation checks the quantity against the lot's on-hand level in the
' effective warehouse, which is cached per lot and warehouse. `propInv_Invoice_Detaillot` is the
' child list. It seeds new rows with the remaining unassigned quantity, prunes empty rows after
' loading and tells the parent line about every change through the "lots" property. Rows need
' `Init` with a context before references can be resolved.
Imports AppCore
Namespace Invoice
    Public Class Inv_Invoice_Detaillot
        Inherits melredor.DD.Invoice.Inv_Invoice_Detaillot
        Implements IDetailObject(Of Inv_Invoice_Detail)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub setParent(ob As Inv_Invoice_Detail) Implements IDetailObject(Of Inv_Invoice_Detail).setParent
            Me.setInvoicedetail(ob)
        End Sub
        Public Sub Init(ddx As MelreDorContext)
            Me._ddx = ddx
        End Sub

        Private _LotStockLevel As melredor.Stock.Stock_Lot_Warehouse_Level = Nothing
        Private _LotStockLevelCacheKey As String = ""
        ''' <summary>
        ''' The cache key combines the lot number with the effective warehouse, so changing either
        ''' one forces a fresh level lookup on the next call.
        ''' </summary>
        Private Function LotStockLevel() As melredor.Stock.Stock_Lot_Warehouse_Level
            Dim cachekey As String = Utils.cachekeybuild(Me.lotno, Utils.coalesce(Me.Invoicedetail.sending_warehouseno, Me.Invoicedetail.Invoice.sending_warehouseno))
            If Not _LotStockLevel Is Nothing AndAlso cachekey = Me._LotStockLevelCacheKey Then
                Return Me._LotStockLevel
            End If
            Dim ls As melredor.Stock.Stock_Lot_Warehouse_Level = melredor.Stock.Stock_Lot_Warehouse_Level.GetStock_Lot_Warehouse_Level(Me._ddx, Me.lotno, Utils.coalesce(Me.Invoicedetail.sending_warehouseno, Me.Invoicedetail.Invoice.sending_warehouseno))
            Me._LotStockLevel = ls
            Me._LotStockLevelCacheKey = cachekey
            Return ls
        End Function

        ''' <summary>
        ''' Checks run in order and stop at the first failure: reference present, lot resolved,
        ''' quantity not negative, then stock on hand. A quantity of 0 passes.
        ''' </summary>
        Public Function IsValid() As Boolean
            ClearErrors()
            If String.IsNullOrEmpty(Me.lot_reference) Then
                SetColumnError("lot_reference", "Lot Reference Empty")
                Return False
            End If
            If Me.lotno Is Nothing Then
                SetColumnError("lot_reference", "Lot Does Not Exist")
                Return False
            End If
            If quantity < 0 Then
                SetColumnError("quantity", "Qty has to be > 0")
                Return False
            End If
            If Invoicedetail.Stock.ShouldCheckStockLevels Then
                ' Applies only when the stock item asks for level checks. With 5 on hand, a
                ' quantity of 7 fails with "Warehouse has only qty 5 for the lot".
                If Me.quantity > LotStockLevel.quantity_on_hand Then
                    Me.SetColumnError("quantity", String.Format("Warehouse has only qty {0} for the lot", LotStockLevel.quantity_on_hand))
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Only lot_reference changes trigger a lookup, but validation runs after any property
        ''' change. A reference change with no parent line or no context exits before validating.
        ''' </summary>
        Private Sub _PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            If e.PropertyName = "lot_reference" Then
                If Me.Invoicedetail Is Nothing Then
                    Exit Sub
                End If
                If Me._ddx Is Nothing Then
                    Exit Sub
                End If
                ' Change events are suspended so that setting lotno or the lot inside this handler
                ' does not re-enter it. The Finally block makes sure they always resume.
                Me.SuspendPropertyChangeEvent()
                Try
                If String.IsNullOrEmpty(Me.lot_reference) Then
                    Me.lotno = Nothing
                Else
                    Dim loadnew As Boolean = False
                    If Me.lotno Is Nothing = False Then
                        loadLot()
                        ' Keeps the already linked lot when its reference still matches, which
                        ' saves a lookup. Otherwise it searches by the parent's stock number and
                        ' the new reference.
                        If Me.Lot.lot_reference = Me.lot_reference Then
                            'ok we can leave it
                        Else
                            loadnew = True
                        End If
                    Else
                        loadnew = True
                    End If
                    If loadnew Then
                        Dim lot As melredor.Stock.Stock_Lot = melredor.Stock.Stock_Lot.Find(Me._ddx, Me.Invoicedetail.stockno, Me.lot_reference)
                        Me.setLot(lot)
                    End If
                End If
                Finally
                    Me.ResumePropertyChangeEvent()
                End Try
            End If
            IsValid()
        End Sub


    End Class

    ''' <summary>
    ''' Child list of lot rows, tied to the parent invoice line through the "invoicedetailno" key.
    ''' </summary>
    Public Class propInv_Invoice_Detaillot
        Inherits MelreDorDetailBindingList(Of Inv_Invoice_Detail, Inv_Invoice_Detaillot)

        Public Sub New(ByVal stm As Inv_Invoice_Detail)
            MyBase.New("invoicedetailno", stm)
        End Sub

        Private Function TotalQty() As Decimal
            Dim ls As Inv_Invoice_Detaillot
            Dim rv As Decimal
            For Each ls In Me
                rv = rv + ls.quantity
            Next
            Return rv
        End Function


        Private Sub propSalesOrderDetailLots_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles Me.AddingNew
            Dim i As New Inv_Invoice_Detaillot
            i.Init(Me._master._ddx)
            i.setParent(Me._master)

            ' Defaults the new row to the quantity not yet covered by lots. For a line quantity of
            ' 10 with lots of 4 and 3, the new row gets 3. If the lots already exceed the line
            ' quantity, it gets 0.
            i.quantity = Math.Max(0, Me._master.quantity - TotalQty)
            e.NewObject = i
        End Sub

        ''' <summary>
        ''' AddNew raises AddingNew, so the row is already initialised before its reference is set,
        ''' which then starts the lot lookup.
        ''' </summary>
        Public Function AddLotByRef(lotref As String) As Inv_Invoice_Detaillot
            Dim n As Inv_Invoice_Detaillot = MyBase.AddNew()
            n.lot_reference = lotref
            Return n
        End Function

        ''' <summary>
        ''' After loading, rows with neither a lot number nor a reference are deleted. If the delete
        ''' throws, the row is only taken out of the list.
        ''' </summary>
        Private Sub propInv_Invoice_Detaillot_AfterLoad() Handles Me.AfterLoad
            Dim ToDelete As New List(Of Inv_Invoice_Detaillot)
            Dim d As Inv_Invoice_Detaillot
            For Each d In Me
                If d.lotno Is Nothing Then
                    If String.IsNullOrEmpty(d.lot_reference) Then
                        ToDelete.Add(d)
                    End If
                End If
            Next
            For Each d In ToDelete
                Try
                    Me.DeleteItem(Me._master._ddx, d)
                Catch ex As Exception
                    Me.Remove(d)
                End Try
            Next
        End Sub

        Private Sub propSalesOrderSerials_ItemAddedOrRemoved() Handles Me.ItemAddedOrRemoved
            _master.PropertyHasChanged("lots")
        End Sub

        Private Sub propSalesOrderSerials_ItemChanged() Handles Me.ItemChanged
            _master.PropertyHasChanged("lots")
        End Sub

    End Class
End Namespace
