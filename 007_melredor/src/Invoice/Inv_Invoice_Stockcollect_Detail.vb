' Describes one line of a stock collection against an invoice, plus the list that holds these
' lines for their collection. Each line reads stock, description, warehouse and quantities through
' its linked invoice line, falling back to Nothing or 0 when that link fails. From those
' quantities it works out how much is still to be collected. It keeps its own collected quantity
' in range whenever that quantity changes.
Namespace Invoice
    Public Class Inv_Invoice_Stockcollect_Detail
        Inherits melredor.DD.Invoice.Inv_Invoice_Stockcollect_Detail
        Implements IDetailObject(Of Inv_Invoice_Stockcollect)

        ''' <summary>
        ''' Attaches this line to its owning collection through the inherited setCollection, which
        ''' is how the detail-object contract is met.
        ''' </summary>
        Public Sub setParent(ob As Inv_Invoice_Stockcollect) Implements IDetailObject(Of Inv_Invoice_Stockcollect).setParent
            Me.setCollection(ob)
        End Sub

        ''' <summary>
        ''' These properties return Nothing or 0 when the invoice line or stock cannot be reached,
        ''' instead of throwing.
        ''' </summary>
        ReadOnly Property StockNo As System.Nullable(Of Integer)
            Get
                Try
                    ' Any failure while reading, including an unreachable invoice line, yields
                    ' Nothing rather than a stock number.
                    Return Inv_Invoice_Detail.stockno
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property
        ReadOnly Property Stock As melredor.Stock.Stmaster
            Get
                Try
                    Return Inv_Invoice_Detail.Stock
                Catch ex As Exception
                    Return Nothing
                End Try

            End Get
        End Property
        ReadOnly Property ItemCode As String
            Get
                Try
                    Return Inv_Invoice_Detail.Stock.stcode
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property
        ReadOnly Property Barcode As String
            Get
                Try
                    Return Inv_Invoice_Detail.Stock.barcode
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property
        ReadOnly Property Bin As String
            Get
                Try
                    ' Three links are followed here (invoice line, stock, bin), and a failure at
                    ' any of them gives Nothing.
                    Return Inv_Invoice_Detail.Stock.Bin.DisplayText
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property
        ReadOnly Property Description As String
            Get
                Try
                    Return Inv_Invoice_Detail.description
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property
        ReadOnly Property Quantity_Invoice As Decimal
            Get
                Try
                    ' The fallback of 0 here and in the two quantities below feeds
                    ' Quantity_LeftToCollect, which has no guard of its own.
                    Return Inv_Invoice_Detail.quantity
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property
        ReadOnly Property Quantity_Collected_Already As Decimal
            Get
                Try
                    Return Inv_Invoice_Detail.quantity_collected
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property
        ReadOnly Property Quantity_CreditNoted As Decimal
            Get
                Try
                    Return Inv_Invoice_Detail.quantity_creditnoted
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property
        ''' <summary>
        ''' With an unreachable invoice line all three terms fall back to 0, so this gives 0 and
        ''' Collected then reads True.
        ''' </summary>
        ReadOnly Property Quantity_LeftToCollect As Decimal
            Get
                ' For example, 10 invoiced, 2 credit-noted and 5 already collected leaves 3.
                Return Me.Quantity_Invoice - Me.Quantity_CreditNoted - Me.Quantity_Collected_Already
            End Get
        End Property
        ReadOnly Property WarehouseName As String
            Get
                Try
                    ' The warehouse comes from the invoice line's sending warehouse, not from the
                    ' collection.
                    Return Inv_Invoice_Detail.Sending_Warehouse.name
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property
        ReadOnly Property Collected As Boolean
            Get
                ' Only an exact zero counts, so a negative remainder reads as not collected.
                Return (Quantity_LeftToCollect = 0)
            End Get
        End Property

        ''' <summary>
        ''' Clamps the entry between minus the amount already collected and the amount left. For
        ''' example, with 3 left and 5 already collected, 7 becomes 3 and -8 becomes -5. Reassigning
        ''' raises this event again, but the value is then already in range.
        ''' </summary>
        Private Sub Inv_Invoice_Stockcollect_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            ' The name must match the inherited property's change notification exactly, or no
            ' clamping happens.
            If e.PropertyName = "quantity_collected" Then
                ' The upper bound is applied before the lower one, so when they cross the lower
                ' bound wins. For example, 2 invoiced, 4 credit-noted and 1 collected gives 0 → -3
                ' → -1.
                If Me.quantity_collected > Me.Quantity_LeftToCollect Then
                    Me.quantity_collected = Me.Quantity_LeftToCollect
                End If
                ' A negative entry undoes earlier collection, but never more than was collected
                ' before.
                Dim minus_already_collected As Decimal = Me.Quantity_Collected_Already * -1
                If Me.quantity_collected < minus_already_collected Then
                    Me.quantity_collected = minus_already_collected
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds the collection lines for one stock collection, keyed to it through collectionno.
    ''' </summary>
    Public Class propInv_Invoice_Stockcollect_Detail
        Inherits MelreDorDetailBindingList(Of Inv_Invoice_Stockcollect, Inv_Invoice_Stockcollect_Detail)

        Public Sub New(stm As Inv_Invoice_Stockcollect)
            ' Details are tied to the collection through collectionno.
            MyBase.New("collectionno", stm)
        End Sub

    End Class
End Namespace
