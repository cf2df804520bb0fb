' Validates and normalises a customer journal line before it is saved. Property change handling
' keeps each line one-sided (debit or credit), recomputes VAT when the amount or VAT type changes,
' takes the default VAT type from the GL account and the description from the customer, and
' rebuilds the reference from the date. isValid reads date limits and the discount account from
' the context config, so Init must have set the context first. Deleting a line is refused once its
' parent journal is completed.
Imports melredor.clsMelreDor

Namespace Customer
Public Class Db_Journal_Detail : Inherits DD.Customer.Db_Journal_Detail
    Implements IDetailObject(Of Db_Journal)

    Public Sub New()
        Me.transdate = DateTime.Now

    End Sub

    ''' <summary>
    ''' Restamps the date and builds the reference as "s" followed by the date in dd-MM-yyyy form,
    ''' the same format the transdate change handler uses.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        transdate = DateTime.Now
        Me.reference = "s" & transdate.Value.ToString("dd-MM-yyyy")
    End Sub

    Public Sub setParent(ob As Db_Journal) Implements IDetailObject(Of Db_Journal).setParent
        setCustjournal(ob)
    End Sub


    ''' <summary>
    ''' Records an error on every failing column instead of stopping at the first, so the caller
    ''' sees all problems at once. ClearErrors runs first so errors from an earlier call do not
    ''' linger. The two discount checks return immediately, so a nonzero discount with no customer
    ''' discount GL account is reported without the negative-value check.
    ''' </summary>
    Public Overloads Function isValid() As Boolean
        Dim valid = True
        ClearErrors()

        If glaccno Is Nothing Then
            SetColumnError("glaccno", "Account not set")
            valid = False
        End If
        If customerno Is Nothing Then
            SetColumnError("customerno", "Customer not set")
            valid = False
        End If
        If vattypeno Is Nothing Then
            SetColumnError("Vattype", "Vat Type Not Set")
            valid = False
        End If

        If glaccno IsNot Nothing Then
            ' Loads the account so its allowpost flag can be read.
            loadGlacc(False, False)
            If Glacc.allowpost = False Then
                SetColumnError("Glacc", "GL Account Not Allow Post")
                valid = False
            End If
        End If

        'entered afterdate check:
        Dim BeforeDate = _ddx.Config.getConfigDate("gl.date.notbefore")
        Dim AfterDate = _ddx.Config.getConfigDate("gl.date.notafter")
        If transdate > AfterDate Then
            SetColumnError("transdate", "Not allowed to post after this date. Change the date in Options & Acc. Defaults.: " & AfterDate.ToShortDateString)
            valid = False
        End If
        If transdate < BeforeDate Then
            SetColumnError("transdate", "Not allowed to post before this date. Change the date in Options & Acc. Defaults.: " & BeforeDate.ToShortDateString)
            valid = False
        End If
        If credit = 0 And debit = 0 Then
            SetColumnError("debit", "Zero Debit and Credit")
            SetColumnError("credit", "Zero Debit and Credit")
            valid = False
        End If

        If settlement_discount_amt <> 0 Then
            If _ddx IsNot Nothing Then
                If _ddx.Config.IsValidGlAccount("gl.acc.customerdiscount") = False Then
                    SetColumnError("settlement_discount_amt", "Customer Discount GL Default Not Set")
                    Return False
                End If
            End If
        End If

        If settlement_discount_amt < 0 Then
            SetColumnError("settlement_discount_amt", "Settlement discount can't be negative")
            Return False
        End If


        Return valid
    End Function

    ''' <summary>
    ''' A line counts as empty when no customer is set, whatever its amounts.
    ''' </summary>
    Public Function isEmpty() As Boolean
        If customerno Is Nothing Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Stores amounts as magnitudes, so a credit of -50 becomes 50; the side is given by which
    ''' field holds the amount.
    ''' </summary>
    Protected Overloads Overrides Function PropertyModify(ByVal propName As String, ByRef value As Object) As Object
        'Make sure all debits and credits are positive before save
        If propName = "credit" Or propName = "debit" Then
            value = Math.Abs(value)
        End If
        Return value
    End Function

    Private Sub Db_Journal_Detail_BeforeDelete() Handles Me.BeforeDelete
        If custjournalno IsNot Nothing Then
            Me.loadCustjournal(False, False)
            If Custjournal.completed Then
                Throw New InvalidBizException("Can't delete line on completed Journal")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entering a positive amount on one side zeroes the other. Writing that zero fails the &gt; 0
    ''' test, so the two branches do not trigger each other in a loop.
    ''' </summary>
    Private Sub Cr_Journal_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "credit" And credit > 0 Then
            debit = 0
            CalcVAT()
        End If
        If e.PropertyName = "debit" And debit > 0 Then
            credit = 0
            CalcVAT()
        End If
        If e.PropertyName = "glaccno" Then
            If glaccno IsNot Nothing Then
                Me.loadGlacc(False, False)
                ' Takes the account's default VAT type whenever the account changes, replacing any
                ' VAT type already chosen.
                vattypeno = Glacc.vatdefaultno

            End If
        End If
        If e.PropertyName = "vattypeno" Then
            CalcVAT()
        End If

        If e.PropertyName = "transdate" Then
            Me.reference = "s" & transdate.Value.ToString("dd-MM-yyyy")
        End If

        If e.PropertyName = "customerno" Then
            If customerno IsNot Nothing Then
                Me.loadCustomer(False, False)
                ' Overwrites any description already typed with the customer's name.
                description = Me.Customer.name
            End If
        End If

    End Sub

    ''' <summary>
    ''' Because the change handler keeps one side at zero, credit + debit equals the line amount,
    ''' and that amount is passed to amountFromInclusive. A result at or below zero is stored as 0,
    ''' and so is any line without a VAT type.
    ''' </summary>
    Public Sub CalcVAT()
        If vattypeno IsNot Nothing Then
            Me.loadVattype(False, False)

            'Generate global VAT amount:
            Dim v = Vattype.amountFromInclusive(credit + debit)
            If v > 0 Then
                vatamount = v
            Else
                vatamount = 0
            End If

        Else
            vatamount = 0

        End If
    End Sub

End Class
End Namespace
