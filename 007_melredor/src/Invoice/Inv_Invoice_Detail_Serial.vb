' Checks one serial number recorded against an invoice line, against the stock serial register.
' Validation runs whenever a property changes or the serial is assigned. It reads the parent
' line's stock item, return and trade-in flags and quantity, and its warehouse, falling back to
' the invoice's warehouse. Errors are reported through column errors on `serialno`. A context can
' be passed to the constructor; without one, validation opens its own context and `SerialNumber`
' returns Nothing.
Namespace Invoice
    Public Class Inv_Invoice_Detail_Serial
        Inherits melredor.DD.Invoice.Inv_Invoice_Detail_Serial
        Implements IDetailObject(Of Inv_Invoice_Detail)

        Public Overloads Sub setParent(ob As Inv_Invoice_Detail) Implements IDetailObject(Of Inv_Invoice_Detail).setParent
            Me.setInv_Invoice_Detail(ob)
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ddx As MelreDorContext, serialno As String)
            MyBase.New()
            Me._ddx = ddx
            Me.serialno = serialno
        End Sub

        ''' <summary>
        ''' Returns False with no column error when the parent line or serial is missing. With
        ''' Stock_Serial_Strict off, every serial that passes that first check is accepted.
        ''' </summary>
        Public Function IsValid() As Boolean
            ClearErrors()
            If Me.Inv_Invoice_Detail Is Nothing Or String.IsNullOrEmpty(Me.serialno) Then
                Return False
            End If

            Dim ddx As MelreDorContext
            ' Objects built with the parameterless constructor have no context, so validation
            ' creates a fresh one from Main rather than failing.
            If _ddx Is Nothing Then
                ddx = Main.newMelreDorContext()
            Else
                ddx = _ddx
            End If

            'only do the next bits of code if the setting for Strict Serial Checking is turned on
            If ddx.Config.Stock_Serial_Strict = True Then

                'first check that item has serial numbers


                Dim checkIfExists As Boolean = False
                Dim checkIfNotExists As Boolean = False
                ' Picks the checks from the line type. A trade-in with quantity 2 is only checked
                ' for not being used yet, and a trade-in with quantity 0 or less gets no checks. A
                ' return is checked for existence here and for prior use below. A normal sale must
                ' exist and be unused.
                If Me.Inv_Invoice_Detail.Stock.is_trade_in = True Then
                    If Me.Inv_Invoice_Detail.quantity > 0 Then
                        checkIfNotExists = True
                    End If
                Else
                    If Me.Inv_Invoice_Detail.is_return = True Then
                        checkIfExists = True
                    Else
                        checkIfExists = True
                        checkIfNotExists = True
                    End If
                End If

                If checkIfExists = True Then
                    'Check Serial exists
                    If melredor.Stock.St_Serial_Number.SerialExists(ddx, Me.Inv_Invoice_Detail.stockno, Me.serialno) = True Then
                        'Check whether the serial no is in the right warehouse
                        Dim serialno As melredor.Stock.St_Serial_Number = melredor.Stock.St_Serial_Number.ForSerialAndStockNoNoCreate(ddx, Me.serialno, Me.Inv_Invoice_Detail.stockno)
                        If Not serialno Is Nothing Then
                            If Not serialno.warehouseno Is Nothing Then
                                ' The line's own sending warehouse wins over the invoice's. A
                                ' serial with no warehouse recorded skips this comparison.
                                If AppCore.Utils.coalesce(Me.Inv_Invoice_Detail.sending_warehouseno, Me.Inv_Invoice_Detail.Invoice.sending_warehouseno) = serialno.warehouseno = False Then
                                    Me.SetColumnError("serialno", "Serial number warehouse does not match invoice warehouse")
                                    Return False
                                End If
                            End If
                        End If


                    Else
                        Me.SetColumnError("serialno", "Serial Number Does Not Exist")
                        Return False
                    End If
                End If

                If checkIfNotExists = True Then
                    'Check serial hasn't already been used
                    If melredor.Stock.St_Serial_Number.IsSerialNumberUsed(ddx, Me.Inv_Invoice_Detail.stockno, Me.serialno) = True Then
                        Me.SetColumnError("serialno", "Serial Number Already Used")
                        Return False
                    End If
                End If

                ' A return must refer to a serial that was already used, the opposite of the sale
                ' check above.
                If Me.Inv_Invoice_Detail.is_return = True Then

                    If melredor.Stock.St_Serial_Number.IsSerialNumberUsed(ddx, Me.Inv_Invoice_Detail.stockno, Me.serialno) = False Then
                        Me.SetColumnError("serialno", "Serial Number Not Previously Invoiced")
                        Return False
                    End If

                End If
            End If

            Return True
        End Function

        ''' <summary>
        ''' Revalidates on every property change, so column errors always reflect the current state.
        ''' </summary>
        Private Sub Inv_Invoice_Detail_Serial_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            IsValid()
        End Sub

        Public Overrides Property serialno As String
            Get
                Return MyBase.serialno
            End Get
            Set(value As String)
                MyBase.serialno = value
                Try
                    ' Exceptions from validation are swallowed so that assigning a serial always
                    ' succeeds, even when the context or parent data cannot be read.
                    IsValid()
                Catch ex As Exception

                End Try
            End Set
        End Property

        Public ReadOnly Property SerialNumber As melredor.Stock.St_Serial_Number
            Get
                If Me._ddx Is Nothing Then
                    Return Nothing
                Else
                    If Me.isloadedInv_Invoice_Detail() = False Then
                        Return Nothing
                    End If

                    ' The NoCreate lookup returns the register entry for this serial and stock
                    ' item without adding a new one.
                    Return melredor.Stock.St_Serial_Number.ForSerialAndStockNoNoCreate(Me._ddx, Me.serialno, Inv_Invoice_Detail.stockno)
                End If

            End Get
        End Property

    End Class
End Namespace
