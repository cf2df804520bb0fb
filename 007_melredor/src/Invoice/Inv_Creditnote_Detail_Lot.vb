' Credit-note detail lots resolve a typed lot reference to a stock lot and validate each entry.
' The binding list gives each added lot its context, its parent and a default quantity, and
' reports changes to the owning detail. Changing lot_reference looks up or creates the lot for the
' parent's stock item and supplier, then validates again. Any add, remove or edit raises a "lots"
' change on the master.
Namespace Invoice
Public Class Inv_Creditnote_Detail_Lot
    Inherits DD.Invoice.Inv_Creditnote_Detail_Lot
    Implements IDetailObject(Of Inv_Creditnote_Detail)

    Public Sub Init(ddx As MelreDorContext)
        MyBase._ddx = ddx
    End Sub

    Public Sub setParent(ob As Inv_Creditnote_Detail) Implements IDetailObject(Of Inv_Creditnote_Detail).setParent
        setCreditnotedetail(ob)
    End Sub

    ''' <summary>
    ''' Stops at the first failing check, so at most one column error is set; a missing lotno is
    ''' reported against lot_reference because the lot is derived from it.
    ''' </summary>
    Public Overloads Function IsValid() As Boolean
        ClearErrors()

        If String.IsNullOrEmpty(lot_reference) Then
            SetColumnError("lot_reference", "Lot Reference Empty")
            Return False
        End If

        If Not lotno.HasValue Then
            SetColumnError("lot_reference", "Lot Does Not Exist")
            Return False

        End If

        If quantity < 0 Then
            SetColumnError("quantity", "Qty has to be > 0")
            Return False
        End If

        Return True
    End Function

    Private Sub _PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles MyBase.PropertyChanged

        If e.PropertyName = "lot_reference" Then
            ' Without a parent detail or a context the reference cannot be resolved, but
            ' validation below still runs.
            If Creditnotedetail Is Nothing Then Return
            If _ddx Is Nothing Then Return

            SuspendPropertyChangeEvent()
            Try
            If String.IsNullOrEmpty(lot_reference) Then
                lotno = Nothing
            Else

                Dim lookup = False
                ' A set lotno is kept only while its lot still carries the same reference;
                ' otherwise FindOrCreate resolves it.
                If lotno IsNot Nothing Then
                    loadLot(False, False)
                    If Lot.lot_reference <> lot_reference Then lookup = True
                Else
                    lookup = True
                End If

                If lookup Then
                    setLot(Stock.Stock_Lot.FindOrCreate(_ddx, Creditnotedetail.stockno.Value, lot_reference, CInt(Creditnotedetail.Stock.supplierno)))
                End If
            End If

            Finally
            ResumePropertyChangeEvent()
            End Try
        End If

        IsValid()
    End Sub

End Class
Public Class propInv_Creditnote_Detail_Lot
    Inherits MelreDorDetailBindingList(Of Inv_Creditnote_Detail, Inv_Creditnote_Detail_Lot)

    Sub New(stm As Inv_Creditnote_Detail)
        MyBase.New("creditnotedetailno", stm)
    End Sub


    Private Function TotalQty() As Decimal
        Dim t As Decimal
        For Each l In Me
            t += l.quantity
        Next
        Return t
    End Function

    Private Sub propSalesOrderDetailLots_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles MyBase.AddingNew
        Dim newob = New Inv_Creditnote_Detail_Lot
        newob.Init(_master._ddx)
        newob.setParent(_master)
        ' The default is the remaining parent quantity, floored at zero: a master of 10 with lots
        ' totalling 7 gives 3, and lots totalling 12 give 0.
        newob.quantity = Math.Max(0, _master.quantity - TotalQty())
        e.NewObject = newob
    End Sub

    Public Function AddLotByRef(lotref As String) As Inv_Creditnote_Detail_Lot

        Dim lot = AddNew()

        lot.lot_reference = lotref
        Return lot
    End Function


    Private Sub propSalesOrderSerials_ItemAddedOrRemoved() Handles MyBase.ItemAddedOrRemoved
        _master.PropertyHasChanged("lots")
    End Sub

    Private Sub propSalesOrderSerials_ItemChanged() Handles MyBase.ItemChanged
        _master.PropertyHasChanged("lots")
    End Sub


End Class
End Namespace
