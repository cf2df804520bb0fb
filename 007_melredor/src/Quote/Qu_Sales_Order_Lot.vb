' Wraps a sales-order lot row, which ties part of a detail's allocation to a stock lot reference.
' A handler attached in the constructor resolves the typed lot reference to a lot number through
' the parent detail's stock item and makes the allocated quantity follow the packed quantity.
' After any property change it re-runs validation. A lot that has been invoiced or packed cannot
' be deleted.
Imports MelreDorBase
Imports melredor.DD
Imports melredor.Stock
Imports System.ComponentModel
Imports DDbase

Namespace Quote
Public Class Qu_Sales_Order_Lot
    Inherits DD.Quote.Qu_Sales_Order_Lot
    Implements IDetailObject(Of Qu_Sales_Order_Detail)


    Private _ddx As MelreDorContext

    ''' <summary>
    ''' The handlers are attached here, so every instance validates and guards deletion without
    ''' further setup.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        AddHandler BeforeDelete, AddressOf Qu_Sales_Order_Lot_BeforeDelete
        AddHandler PropertyChanged, AddressOf Qu_Sales_Order_Lot_PropertyChanged
    End Sub

    Public Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx

    End Sub
    Public Sub setParent(ob As Qu_Sales_Order_Detail) Implements IDetailObject(Of Qu_Sales_Order_Detail).setParent
        setSalesorderdetail(ob)
    End Sub


    ''' <summary>
    ''' True once any quantity has been invoiced or packed, meaning the lot reference should no
    ''' longer be edited.
    ''' </summary>
    Public Function ShouldLockRef() As Boolean

        If quantity_invoiced > 0 Then
            Return True
        End If
        If quantity_packed > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The first failing check wins. The lot number comes from the property-change handler, so an
    ''' unmatched reference surfaces as "Lot Does Not Exist" on the reference column, and zero
    ''' quantities pass.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()

        If String.IsNullOrEmpty(lot_reference) Then
            SetColumnError("lot_reference", "Lot Reference Empty")
            Return False
        End If

        If Not lotno.HasValue Then
            SetColumnError("lot_reference", "Lot Does Not Exist")
            Return False
        End If

        If quantity_allocated < 0 Then
            SetColumnError("quantity_allocated", "Allocated has to be > 0")
            Return False
        End If

        If quantity_packed < 0 Then
            SetColumnError("quantity_packed", "Packed has to be > 0")
            Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' Throwing InvalidBizException here blocks the deletion of lots already used downstream.
    ''' </summary>
    Private Sub Qu_Sales_Order_Lot_BeforeDelete()
        'see if we can remove this lot from the order
        'e.g. if it has been invoiced or packed then no!
        If quantity_invoiced > 0 Then
            Throw New InvalidBizException("Can't delete lot reference used on invoice")
        End If
        If quantity_packed > 0 Then
            Throw New InvalidBizException("Can't delete lot reference that has been packed")
        End If

    End Sub


    Private Sub Qu_Sales_Order_Lot_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case "lot_reference"
                ' Lookup needs both the parent detail, whose stockno must have a value, and the
                ' context; without them the reference is left unresolved.
                If Salesorderdetail Is Nothing Then
                    Exit Sub
                End If
                If _ddx Is Nothing Then Exit Sub

                ' Events are suspended so that setting lotno or the lot does not re-enter this
                ' handler; Finally resumes them even if Find throws.
                SuspendPropertyChangeEvent()
                Try

                If String.IsNullOrEmpty(lot_reference) Then
                    lotno = Nothing
                Else
                    Dim lotChange As Boolean = False
                    If lotno.HasValue Then
                        loadLot()
                        ' When the loaded lot already has this reference, no lookup is done.
                        If Lot.lot_reference = lot_reference Then
                        Else
                            lotChange = True
                        End If
                    Else
                        lotChange = True
                    End If

                    If lotChange Then
                        Dim foundLot = Stock_Lot.Find(_ddx, CType(Salesorderdetail, melredor.DD.Quote.Qu_Sales_Order_Detail).stockno.Value, lot_reference)
                        setLot(foundLot)
                    End If


                End If

                Finally
                    ResumePropertyChangeEvent()
                End Try

            Case "quantity_packed"
                ' The allocated quantity follows the packed quantity, so packing 5 sets allocated
                ' to 5.
                quantity_allocated = quantity_packed
        End Select

        ' Runs after every property change, not only the two handled above.
        IsValid()
    End Sub

End Class
End Namespace
