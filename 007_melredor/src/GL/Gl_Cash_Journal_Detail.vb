' Business rules for one line of a cash journal. Credit and debit are forced to absolute values,
' and a change to one can be copied into the other depending on whether the parent journal is a
' payment. VAT is recalculated from the VAT-inclusive side, and each line is validated before
' posting. Init must run first because isValid reads settings through _ddx. The PropertyChanged
' handler only acts once a journal is attached through setParent.
Imports melredor.DD

Namespace GL
Public Class Gl_Cash_Journal_Detail
    Inherits DD.GL.Gl_Cash_Journal_Detail
    Implements IDetailObject(Of Gl_Cash_Journal)

    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        transdate = Date.Now
        ' An "s" prefix marks a reference as generated. The transdate handler rewrites only empty
        ' references or those that start with "s", so typed references survive date changes.
        reference = "s" & AppCore.Utils.date2string(transdate)
    End Sub

    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
        If propName = "credit" Or propName = "debit" Then
            ' For example, a credit of -25.50 is stored as 25.50, so signs never carry meaning and
            ' the journal type decides direction.
            value = Math.Abs(value)
        End If
        Return value
    End Function

    Private Sub Gl_Cash_Journal_Detail_BeforeDelete() Handles Me.BeforeDelete
        If journalno.HasValue Then
            ' The parent journal is loaded so its completed flag can be read. Lines not attached
            ' to a journal can always be deleted.
            loadJournal(False, False)
            If Journal.completed Then
                Throw New InvalidBizException("Can't delete line on completed Journal")
            End If
        End If
    End Sub

    Private Sub Gl_Cash_Journal_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' Reading Journal before a parent is set may be Nothing or may throw. Either way the
        ' handler stops, so edits made before attaching cause no copying or VAT recalculation.
        Try
            If Journal Is Nothing Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        If e.PropertyName = "glaccno" AndAlso glaccno IsNot Nothing Then
            loadGlacc(False, False)
            ' Assigning vattypeno raises PropertyChanged again, which reaches Calc.
            vattypeno = Glacc.vatdefaultno
        End If
        ' On a payment, entering credit 100 while debit is 0 sets debit to 100. A deposit copies
        ' debit into credit the same way.
        If Journal.isPayment And e.PropertyName = "credit" And debit = 0 Then
            debit = credit
        End If
        If Not Journal.isPayment And e.PropertyName = "debit" And credit = 0 Then
            credit = debit
        End If
        If e.PropertyName = "credit" Then
            Calc()
        End If
        If e.PropertyName = "debit" Then
            Calc()
        End If
        If e.PropertyName = "vattypeno" Then
            Calc()
        End If
        If e.PropertyName = "transdate" Then
            If transdate.HasValue Then
                If String.IsNullOrEmpty(reference) Then
                    reference = "s" & AppCore.Utils.date2string(transdate)
                ElseIf reference.StartsWith("s") Then
                    reference = "s" & AppCore.Utils.date2string(transdate)
                End If
            End If
        End If
    End Sub

    Function isEmpty() As Boolean
        If credit = 0 And debit = 0 Then Return True
        Return False
    End Function

    Sub Calc()
        ' Calc takes VAT from debit on payments and from credit on deposits. For example, a debit
        ' of 114.999 is rounded to 115.00, and vatamount becomes amountFromInclusive(115.00).
        If vattypeno.HasValue Then
            loadVattype(False, False)
            Dim amount As Decimal
            If Journal.isPayment Then
                ' Events are suspended so the rounding assignment does not re-enter the handler
                ' and call Calc again.
                SuspendPropertyChangeEvent()
                debit = Math.Round(debit, 2)
                ResumePropertyChangeEvent()
                amount = Vattype.amountFromInclusive(debit)
            Else
                SuspendPropertyChangeEvent()
                credit = Math.Round(credit, 2)
                ResumePropertyChangeEvent()
                amount = Vattype.amountFromInclusive(credit)
            End If
            vatamount = amount
        End If
    End Sub

    Function isValid() As Boolean
        ' Checks keep going after a failure so that every column error is shown at once. A missing
        ' journal is the one early exit, and lines on a completed journal skip all further checks.
        isValid = True
        ClearErrors()
        If journalno Is Nothing Then
            SetColumnError("journalno", "Journal Not Set")
            Return False
        End If
        If Journal.completed Then
            Return True
        End If
        If glaccno Is Nothing Then
            SetColumnError("glaccno", "Account not set")
            isValid = False
        End If
        If vattypeno Is Nothing Then
            SetColumnError("Vattype", "Vat Type Not Set")
            isValid = False
        End If
        If glaccno.HasValue Then
            loadGlacc(False, False)
            If Not Glacc.allowpost Then
                SetColumnError("Glacc", "GL Account Not Allow Post")
                isValid = False
            End If
        End If

        Dim err As String
        If transdate Is Nothing Then
            err = "Transdate empty"
        Else
            ' isValidPostDate returns Nothing for an acceptable date and an error message
            ' otherwise.
            err = _ddx.Config.isValidPostDate(transdate)
        End If
        If err IsNot Nothing Then
            SetColumnError("transdate", err)
            isValid = False
        End If
        If debit = 0 And credit = 0 Then
            SetColumnError("debit", "Debit and Credit both Zero(0)")
            SetColumnError("credit", "Debit and Credit both Zero(0)")
            isValid = False
        End If
        ' With credit 100 and debit 120 the payment line fails. A credit of 0 skips this check.
        If Journal.isPayment And credit > 0 And debit > credit Then
            SetColumnError("debit", "Payment can't be larger than Cheque amount")
            SetColumnError("credit", "Payment can't be larger than Cheque amount")
            isValid = False
        End If
        If Not Journal.isPayment And debit > 0 And credit > debit Then
            SetColumnError("debit", "sub Amount can't be larger than Deposit amount")
            SetColumnError("credit", "sub Amount can't be larger than Deposit amount")
            isValid = False
        End If

    End Function

    Public Sub setParent(ob As Gl_Cash_Journal) Implements IDetailObject(Of Gl_Cash_Journal).setParent
        setJournal(ob)
    End Sub
End Class
End Namespace
