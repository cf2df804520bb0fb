' A serial number row recorded against a stock take line for a serialised item. Validation
' requires a serial and, in strict mode, requires that serial to already exist when the line's
' variance is not positive.
Namespace Stock
Public Class Stock_Take_Serial
    Inherits DD.Stock.Stock_Take_Serial
    Implements IDetailObject(Of Stock_Take_Detail)

    Public Sub setParent(ob As Stock_Take_Detail) Implements IDetailObject(Of Stock_Take_Detail).setParent
        setTakedetail(ob)
    End Sub

    ''' <summary>
    ''' Used by Stock_Take_Detail.isValid, which takes this row's error text.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()

        If String.IsNullOrEmpty(serial) Then
            _error = "Serial Number not filled in"
            SetColumnError("serial", _error)
            Return False
        End If

        If _ddx.Config.Stock_Serial_Strict Then
            Dim sn As St_Serial_Number
            ' The lookup is either across all items or limited to this line's stock item,
            ' depending on configuration.
            If _ddx.Config.Stock_Serial_GlobalUnique Then
                sn = St_Serial_Number.FindBySerialNo(_ddx, Me.serial)
            Else
                sn = St_Serial_Number.ForSerialAndStockNoNoCreate(_ddx, Me.serial, Me.Takedetail.stockno)
            End If

            ' A zero or negative variance means units are missing, so each serial must be known;
            ' for example, counted 3 against onhand 5 gives -2. A positive variance allows new
            ' serials.
            If Takedetail.QtyDiff <= 0 Then
                If sn Is Nothing Then
                    SetColumnError("serial", "Serial Number Not Found")
                    Return False
                End If
            End If
        End If

        Return True
    End Function

End Class
End Namespace
