' Serial number row under a goods-receiving detail line, validated by requiring a serial and,
' under strict serial config, rejecting one already recorded unless that record has an rtsno.
Namespace Stock
Public Class St_Goods_Receiving_Serial
    Inherits DD.Stock.St_Goods_Receiving_Serial
    Implements IDetailObject(Of St_Goods_Receiving_Detail)

    Public Overloads Sub setParent(ByVal ob As St_Goods_Receiving_Detail) Implements IDetailObject(Of St_Goods_Receiving_Detail).setParent
        Me.setGrvdetail(ob)
    End Sub

    Public Function isValid() As Boolean
        ClearErrors()
        If String.IsNullOrEmpty(Me.serial) Then
            _error = "Serial Number not filled in"
            SetColumnError("serial", _error)
            Return False
        End If

        If _ddx.Config.Stock_Serial_Strict Then
            Dim sn As St_Serial_Number
            If _ddx.Config.Stock_Serial_GlobalUnique Then
                sn = St_Serial_Number.FindBySerialNo(_ddx, Me.serial)
            Else
                ' Without global uniqueness the lookup is scoped to the parent detail's stockno,
                ' so setParent must have run first.
                sn = St_Serial_Number.ForSerialAndStockNoNoCreate(_ddx, Me.serial, Me.Grvdetail.stockno)
            End If
            If sn IsNot Nothing Then
                ' A found serial with rtsno set passes.
                If Not sn.rtsno.HasValue Then
                    SetColumnError("serial", "Serial Number Exists")
                    Return False
                End If
            End If
        End If

        Return True
    End Function

End Class

End Namespace
