' Single supplier journal line, edited through the parent's Details list. Property changes keep
' the line one-sided and fill in defaults, and entering an amount or VAT type recalculates VAT.
' isValid records every problem as a column error and needs Init to supply the context that holds
' the posting date limits.
Imports melredor.DD
Imports melredor.GL

Namespace Supplier
Public Class Cr_Journal_Detail
    Inherits DD.Supplier.Cr_Journal_Detail
    Implements IDetailObject(Of Cr_Journal)

    Public Sub New()
        transdate = DateTime.Today

    End Sub
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
    End Sub

    ''' <summary>
    ''' Unlike the header's check, every rule is tested, so a line can carry several column errors
    ''' at once; dates equal to the limits pass.
    ''' </summary>
    Public Function isValid() As Boolean
        Dim valid As Boolean = True
        ClearErrors()
        If supplierno Is Nothing Then
            SetColumnError("supplierno", "Supplier Required")
            valid = False
        End If
        If glaccno Is Nothing Then
            SetColumnError("glaccno", "Account not set")
            valid = False
        End If
        If glaccno IsNot Nothing Then
            loadGlacc(False, False)
            If Not Glacc.allowpost Then
                SetColumnError("Glacc", "GL Account Not Allow Post")
                valid = False
            End If
        End If
        If vattypeno Is Nothing Then
            SetColumnError("Vattype", "Vat Type Not Set")
            valid = False
        End If

        Dim gl_date_before As DateTime = _ddx.Config.GL_NotPost_Before
        Dim gl_date_after As DateTime = _ddx.Config.GL_NotPost_After

        If transdate > gl_date_after Then
            SetColumnError("transdate", "Date after Not Post After setting: " & gl_date_after.ToShortDateString)
            valid = False
        End If
        If transdate < gl_date_before Then
            SetColumnError("transdate", "Date before Not Post Before setting: " & gl_date_before.ToShortDateString)
            valid = False
        End If

        ' Any equal pair fails; since a positive amount on one side clears the other, equality
        ' normally means both are zero.
        If debit = credit Then
            SetColumnError("debit", "Debits and Credits are Zero(0)")
            SetColumnError("credit", "Debits and Credits are Zero(0)")
            valid = False
        End If
        Return valid
    End Function

    ''' <summary>
    ''' Debit and credit are stored non-negative, so -50 becomes 50; direction comes only from which
    ''' side holds the amount.
    ''' </summary>
    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
        If propName = "credit" Or propName = "debit" Then
            value = Math.Abs(value)
        End If
        Return value
    End Function

    Private Sub Cr_Journal_Detail_BeforeDelete() Handles Me.BeforeDelete
        If crjrnlno IsNot Nothing Then
            loadCrjrnl(False, False)
            If Crjrnl.completed Then
                Throw New InvalidBizException("Can't delete line on completed Journal")
            End If
        End If
    End Sub

    Private Sub Cr_Journal_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' Setting debit back to 0 raises another change, but its debit > 0 test fails, so the
        ' handlers do not loop.
        If e.PropertyName = "credit" And credit > 0 Then
            debit = 0.0
            Calc()
        End If
        If e.PropertyName = "debit" And debit > 0 Then
            credit = 0.0
            Calc()
        End If

        If e.PropertyName = "glaccno" AndAlso glaccno IsNot Nothing Then
            loadGlacc(False, False)
            ' This assignment raises a vattypeno change, which recalculates VAT.
            vattypeno = Glacc.vatdefaultno
        End If

        If e.PropertyName = "vattypeno" Then
            Calc()
        End If

        If e.PropertyName = "transdate" Then
            reference = "s" & transdate.Value.ToString("dd-MM-yyyy")
        End If

        If e.PropertyName = "supplierno" AndAlso supplierno IsNot Nothing Then
            description = SupplierName & "- Payment"
        End If
    End Sub

    ''' <summary>
    ''' Treats the line amount as VAT-inclusive; debit plus credit is the single non-zero side.
    ''' Without a VAT type, vatamount is left unchanged.
    ''' </summary>
    Public Sub Calc()
        If vattypeno IsNot Nothing Then
            loadVattype(False, False)
            Dim v As Decimal = Vattype.amountFromInclusive(credit + debit)
            vatamount = v
        End If
    End Sub

    Public ReadOnly Property GLaccountDescription As String
        Get
            loadGlacc(False, False)
            Return Glacc.description
        End Get
    End Property

    Public ReadOnly Property SupplierName As String
        Get
            loadSupplier(False, False)
            Return Me.Supplier.nametrading
        End Get
    End Property

    ''' <summary>
    ''' A line with a GL account but no supplier or amount still counts as empty.
    ''' </summary>
    Public Function isEmpty() As Boolean
        If supplierno Is Nothing And debit = 0 And credit = 0 Then
            Return True
        End If
        Return False
    End Function

    Public Sub setParent(ob As Cr_Journal) Implements IDetailObject(Of Cr_Journal).setParent
        setCrjrnl(ob)
    End Sub
End Class
End Namespace
