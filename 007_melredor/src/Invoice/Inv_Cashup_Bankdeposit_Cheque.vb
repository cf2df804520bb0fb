' Represents one cheque line on a bank deposit and attaches to its deposit through setParent. When
' its own properties change, it copies the customer name from the selected customer and turns a
' typed branch code into a branch number. Read-only properties look up the bank description
' through the branch, the customer code, and the parent deposit's date.
Namespace Invoice
Public Class Inv_Cashup_Bankdeposit_Cheque
    Inherits DD.Invoice.Inv_Cashup_Bankdeposit_Cheque
    Implements IDetailObject(Of Inv_Cashup_Bankdeposit)

    Public Sub setParent(ob As Inv_Cashup_Bankdeposit) Implements IDetailObject(Of Inv_Cashup_Bankdeposit).setParent
        Me.setBankdeposit(ob)
    End Sub

    ''' <summary>
    ''' Clearing custno or blanking the branch code leaves customer_name and bankbranchno as they
    ''' were.
    ''' </summary>
    Private Sub Inv_Cashup_Bankdeposit_Cheque_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "custno" Then
            If Me.custno.HasValue Then
                Me.loadCust(False, False)
                Me.customer_name = Me.Cust.name
            End If
        End If
        If e.PropertyName = "bankbranchcode" Then
            If Not String.IsNullOrWhiteSpace(Me.bankbranchcode) Then
                Me.bankbranchno = Common.C_Bankbranches.FindBranchNoByBranchCode(Me.bankbranchcode, _ddx)
            End If

        End If
    End Sub

    ''' <summary>
    ''' The result is "" when no branch is set, "NotSet" when the branch has no bank, and otherwise
    ''' the bank's description.
    ''' </summary>
    ReadOnly Property BankName As String
        Get
            If Me.bankbranchno.HasValue Then
                Me.loadBankbranch(False, False)
                If Not Me.Bankbranch.bankno.HasValue Then
                    Return "NotSet"
                End If
                Me.Bankbranch.loadBank(False, False)
                Return Me.Bankbranch.Bank.description
            End If
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Fetches only the dbcode property of the customer. A cheque with no customer reports "CASH".
    ''' </summary>
    ReadOnly Property CustomerCode As String
        Get
            If Me.custno.HasValue Then
                Return CStr(_ddx.getObjectSingleProp(Of Customer.Dbmaster)(custno, "dbcode"))
            Else
                Return "CASH"
            End If
        End Get
    End Property

    ''' <summary>
    ''' The date is taken from the parent deposit, which is loaded on each read.
    ''' </summary>
    ReadOnly Property Datum As Date
        Get
            Me.loadBankdeposit(False, False)
            Return Me.Bankdeposit.datum
        End Get
    End Property
   
End Class
End Namespace
