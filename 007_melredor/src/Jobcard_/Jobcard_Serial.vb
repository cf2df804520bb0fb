' Checks a jobcard line's serial number each time serial is set and records a column error when a
' check fails. Lines on invoiced jobcards always pass. Otherwise, under strict serial checking,
' the kind of line decides what is checked: trade-ins with positive quantity need an unused
' serial, returns need an existing one, and other lines need both.
Namespace Jobcard_
Public Class Jobcard_Serial
    Inherits DD.Jobcard_.Jobcard_Serial
    Implements IDetailObject(Of Jobdetails)

    Public Sub Init(ddx As MelreDorContext)
        Me._ddx = ddx
    End Sub
    Public Sub setParent(ob As Jobdetails) Implements IDetailObject(Of Jobdetails).setParent
        setJobcardetail(ob)
    End Sub
    Public Function IsValid() As Boolean
        ClearErrors()

        If Me.Jobcardetail IsNot Nothing AndAlso Me.Jobcardetail.Job.invoiceno IsNot Nothing Then
            Return True
        End If

        ' A line with no detail or an empty serial fails without setting any column error.
        If Me.Jobcardetail Is Nothing Or String.IsNullOrEmpty(serial) Then
            Return False
        End If

        Dim ddx As MelreDorContext
        ' Falls back to a new context from Main when Init was never called.
        If _ddx Is Nothing Then
            ddx = Main.newMelreDorContext()
        Else
            ddx = _ddx
        End If
        If ddx.Config.Stock_Serial_Strict Then
            Dim NeedSerialExists As Boolean = False
            Dim NeedSerialNotExists As Boolean = False
            ' A trade-in with zero or negative quantity needs neither check, so it passes.
            If Me.Jobcardetail.Stock.is_trade_in Then
                If Me.Jobcardetail.quantity > 0 Then
                    NeedSerialNotExists = True
                End If
            ElseIf Me.Jobcardetail.is_return Then
                NeedSerialExists = True
            Else
                NeedSerialExists = True
                NeedSerialNotExists = True
            End If

            If NeedSerialExists AndAlso Not melredor.Stock.St_Serial_Number.SerialExists(ddx, Me.Jobcardetail.stockno, serial) Then
                SetColumnError("serial", "Serial Number Does Not Exist")
                Return False
            End If

            If NeedSerialNotExists AndAlso melredor.Stock.St_Serial_Number.IsSerialNumberUsed(ddx, Me.Jobcardetail.stockno, serial) Then
                SetColumnError("serial", "Serial Number Already Used")
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub Inv_Invoice_Detail_Serial_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

    End Sub

    Public Overrides Property serial As String
        Get
            Return MyBase.serial
        End Get
        Set(value As String)
            MyBase.serial = value
            ' Exceptions from validation are discarded, so the assignment always completes and
            ' failures show only through the column errors.
            Try
                IsValid()
            Catch ex As Exception

            End Try
        End Set
    End Property
End Class
End Namespace
