' Holds one serial number for a production run and checks it against the run's mode: in mode "B"
' the serial must already exist for the run's stock item, otherwise it must not already be in use.
' Validation reruns whenever serial_number changes, and any exception it throws there is ignored.
Imports melredor.DD.Stock

Namespace Stock
    Public Class St_Bom_Production_Run_Serial
        Inherits DD.Stock.St_Bom_Production_Run_Serial
        Implements IDetailObject(Of St_Bom_Production_Run)

        Public Sub setParent(ByVal ob As St_Bom_Production_Run) Implements IDetailObject(Of St_Bom_Production_Run).setParent
            setProdrun(ob)
        End Sub

        Public Function IsValid() As Boolean
            ClearErrors()
            If String.IsNullOrEmpty( serial_number ) Then
                SetColumnError("serial_number", "Serial Number Empty")
                Return False
            End If
            ' Without a parent run the mode can't be checked, so validation fails with no message
            ' set.
            If Prodrun Is Nothing Then Return False
            If Prodrun.mode = "B" Then
                If Not Stock.St_Serial_Number.SerialExists(_ddx, Prodrun.stockno, serial_number) Then
                    _error = "Serial Number Does Not Exist"
                    SetColumnError("serial_number", "Serial Number Does Not Exist")
                    Return False
                End If
            Else
                Dim serob As Stock.St_Serial_Number
                ' With globally unique serials the lookup is by serial alone, otherwise it is
                ' scoped to the run's stock item. A found serial counts as in use only when its
                ' rtsno is Nothing.
                If _ddx.Config.Stock_Serial_GlobalUnique Then
                    serob = Stock.St_Serial_Number.FindBySerialNo(_ddx, serial_number)
                Else
                    serob = Stock.St_Serial_Number.ForSerialAndStockNoNoCreate(_ddx, serial_number, Prodrun.stockno)
                End If

                If serob IsNot Nothing Then
                    If serob.rtsno Is Nothing Then
                        _error = "Serial Number Already In Use"
                        SetColumnError("serial_number", "Serial Number Already In Use")
                        Return False
                    End If
                End If
            End If

            Return True
        End Function


        Private Sub St_Bom_Production_Run_Serial_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles MyBase.PropertyChanged
            If e.PropertyName = "serial_number" Then
                Try
                    IsValid()
                Catch ex As Exception

                End Try
            End If
        End Sub

    End Class
End Namespace
