' Customer ledger row with derived display values and save-time side effects. Writes to
' allocations are normalised outside loading. Inserts can trigger automatic allocation for the
' customer, and saves of modified rows pass the row to CustomerDetailTasks. Three public flags,
' set by the constructor, switch these effects on or off. Lookups fetch the payment or credit note
' behind a row by its module and document reference.
Imports System.ComponentModel


Namespace Customer
Public Class Dbdetail
    Inherits melredor.DD.Customer.Dbdetail

    Sub New()
        __DoAutoAllocate = True
        __ForceAutoAllocate = False
        __DoUpdateInvoicePaid = True

    End Sub

    ''' <summary>
    ''' Allocations are made non-negative, forced to 0 on credit rows and capped at the debit: with
    ''' debit 100, a value of -150 becomes 150 and then 100. Values pass unchanged while the row or
    ''' its context is loading.
    ''' </summary>
    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
        If Me.__LoadingMode Then
            Return value
        End If
        If Me._ddx Is Nothing OrElse Me._ddx._loading Then
            Return value
        End If
        If propName = "allocations" Then
            value = Math.Abs(value)
            If Me.credit > 0 Then
                value = 0
            End If
            value = Math.Min(Me.debit, value)
        End If

        Return value

    End Function


    ''' <summary>
    ''' The part of the debit not yet covered by allocations.
    ''' </summary>
    Public ReadOnly Property PartlyPaid As Decimal
        Get
            Return Me.debit - Me.allocations
        End Get
    End Property


    Public Property __DoAutoAllocate As Boolean
    Public Property __ForceAutoAllocate As Boolean


    ''' <summary>
    ''' The forced flag allocates unconditionally; otherwise AutoAllocateIfShould decides.
    ''' </summary>
    Private Sub Dbdetail_AfterInsert() Handles Me.AfterInsert
        If __DoAutoAllocate Then
            Me.loadCust()
            If __ForceAutoAllocate Then
                Cust.AutoAllocate(_ddx)
            Else
                Cust.AutoAllocateIfShould(_ddx)
            End If
        End If
    End Sub

    Public Property __DoUpdateInvoicePaid As Boolean
    Private Sub Dbdetail_ModifiedAfterSave() Handles Me.ModifiedAfterSave
        If __DoUpdateInvoicePaid Then
            Dim tasks As New CustomerDetailTasks
            tasks.ProcessOne(Me._ddx, Me)
        End If
    End Sub

    ''' <summary>
    ''' A missing clerk number, or any failure while loading the clerk, yields Nothing. The two name
    ''' properties below follow the same rule.
    ''' </summary>
    Public ReadOnly Property ClerkName() As String
        Get
            Try
                If Me.clerkno.HasValue Then
                    Me.loadClerk()
                    Return Me.Clerk.DisplayName
                End If
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    Public ReadOnly Property EmpName() As String
        Get
            Try
                If Me.empno.HasValue Then
                    Me.loadEmp()
                    Return Me.Emp.DisplayName
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    Public ReadOnly Property UserEditName As String
        Get
            Try
                If Me.usereditno.HasValue Then
                    Me.loadUseredit()
                    Return Me.Useredit.DisplayName
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Only customer-payment rows (module CP) hold a payment number in docrefno; rows of other
    ''' modules throw.
    ''' </summary>
    Public Function GetCustomerPayment(ddx As MelreDorContext) As Dbpayment
        If Me.module_ <> "CP" Then
            Throw New InvalidBizException("No Associated")
        End If
        Return ddx.Load(Of Dbpayment)(Me.docrefno)
    End Function
    Public Function GetCreditNote(ddx As MelreDorContext) As melredor.Invoice.Inv_Creditnote
        If Me.module_ <> "CRN" Then
            Throw New InvalidBizException("No Associated")
        End If
        Return ddx.Load(Of melredor.Invoice.Inv_Creditnote)(Me.docrefno)
    End Function
    ''' <summary>
    ''' Returns the first row the query yields for the module and document number, or Nothing when
    ''' none match.
    ''' </summary>
    Public Shared Function Find(ddx As MelreDorContext, modu As String, docrefno As Integer) As Dbdetail
        Dim ddq As New MelreDorQuery(Of Dbdetail)(ddx)
        ddq.AddWhere("module", modu)
        ddq.AddWhere("docrefno", docrefno)
        ddq.Run()
        If ddq.List.Count > 0 Then
            Return ddq.List(0)
        End If
        Return Nothing
    End Function

End Class
End Namespace
