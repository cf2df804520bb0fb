' Holds one bank deposit for a cashup, made up of note and coin amounts plus a list of cheques.
' Init must run first: it stores the context, sets today's date and an open state, and fills the
' bank name and account number from config. After each save, those two values are written back to
' the same config keys, so the next deposit starts with the bank last used. New cheque rows
' receive this deposit's context, and any cheque edit is reported as a change on the deposit.
Namespace Invoice
Public Class Inv_Cashup_Bankdeposit
    Inherits DD.Invoice.Inv_Cashup_Bankdeposit


    ''' <summary>
    ''' Detail rows are linked through their "bankdepositno" field; WithEvents is what lets the
    ''' AddingNew and ItemChanged handlers below receive the list's events.
    ''' </summary>
    Public WithEvents Cheques As New MelreDorDetailBindingList(Of Inv_Cashup_Bankdeposit, Inv_Cashup_Bankdeposit_Cheque)("bankdepositno", Me, Nothing)

    ''' <summary>
    ''' _ddx set here is used later by AfterSave and by new cheque rows, so Init must run before
    ''' either.
    ''' </summary>
    Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        datum = Date.Today
        completed = False
        Try
            bank_name = _ddx.Config.getConfigStr("invoice.bankdeposit.bank", True)
            bank_accountno =  _ddx.Config.getConfigStr("invoice.bankdeposit.bankaccno", True)
        Catch ex As Exception
           
        End Try
        Me.Cheques.NewMaster()
    End Sub

    ReadOnly Property EmployeeCode As String
        Get
            If employeeno.HasValue Then
                Me.loadEmployee(False, False)
                Return Me.Employee.empcode
            Else
                Return ""
            End If
        End Get
    End Property

    ReadOnly Property EmployeeName As String
        Get
            If employeeno.HasValue Then
                Me.loadEmployee(False, False)
                Return Me.Employee.DisplayName
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' The six fields are added as they stand, not multiplied by a denomination: note_10 = 30,
    ''' note_50 = 100, coins = 4.5 gives 134.5.
    ''' </summary>
    ReadOnly Property CashTotal As Decimal
        Get
            Dim v As Decimal = 0
            v += Me.note_10
            v += Me.note_20
            v += Me.note_50
            v += Me.note_100
            v += Me.note_200
            v += Me.coins
            Return v
        End Get
    End Property

    ReadOnly Property ChequeTotal As Decimal
        Get
            ' Each read loads the cheque list before summing. An empty list gives 0.
            Me.Cheques.Load(Nothing, False)
            Dim v As Decimal = 0
            For Each ch In Me.Cheques
                v += ch.cheque_amount
            Next
            Return v
        End Get
    End Property

    ''' <summary>
    ''' For example, cash 134.5 plus cheques 200 gives 334.5.
    ''' </summary>
    ReadOnly Property DepositTotal As Decimal
        Get
            Return CashTotal + ChequeTotal
        End Get
    End Property
   
    ''' <summary>
    ''' Writes back to the keys Init reads, so the bank details persist as the default for later
    ''' deposits.
    ''' </summary>
    Private Sub Inv_Cashup_Bankdeposit_AfterSave() Handles Me.AfterSave
        Me._ddx.Config.setConfig("invoice.bankdeposit.bank", Me.bank_name)
        Me._ddx.Config.setConfig("invoice.bankdeposit.bankaccno", Me.bank_accountno)
    End Sub

    ''' <summary>
    ''' New cheques need the context for their customer and bank branch lookups.
    ''' </summary>
    Private Sub Cheques_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles Cheques.AddingNew
        Dim newob As New Inv_Cashup_Bankdeposit_Cheque
        newob._ddx = Me._ddx
        e.NewObject = newob
    End Sub
    ''' <summary>
    ''' Raises a change named "cheques" on the deposit, so listeners on the master see edits made to
    ''' detail rows.
    ''' </summary>
    Private Sub Cheques_ItemChanged() Handles Cheques.ItemChanged
        Me.PropertyHasChanged("cheques")
    End Sub
End Class
End Namespace
