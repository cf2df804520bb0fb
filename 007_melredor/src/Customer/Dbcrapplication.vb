' Holds a customer's credit application and keeps its fields consistent. The Prop class links a
' Dbmaster to its single application by custno and can create one on demand. The application
' checks its card number with a check-digit test on load and on every change, and it stamps the
' editing user and date before a modified save. It also scores itself from its business form and
' keeps the salary payday and pay date in step.
Option Strict On

Namespace Customer
Public Class DbcrapplicationProp
    Inherits MelreDorOne2One(Of Dbmaster, Dbcrapplication)

    Public Sub New(ByVal masterob As Dbmaster)
        MyBase.New("custno", masterob)
    End Sub
    ''' <summary>
    ''' After loading, a missing application is replaced by a new one that is forced to insert and
    ''' tied to this customer.
    ''' </summary>
    Public Sub LoadOrCreate()
        Me.Load()
        If Me.Other Is Nothing Then
            Dim new_crap As New Dbcrapplication
            new_crap.__forceInsert = True
            new_crap.setCust(Me._one)
            Me.SetOther(new_crap)
        End If
    End Sub
End Class
Public Class Dbcrapplication
    Inherits melredor.DD.Customer.Dbcrapplication
    Implements IDetailObject(Of Dbmaster)


    ''' <summary>
    ''' Luhn test: padding to even length puts the doubled digits at odd positions left of the check
    ''' digit, and a doubled value above 9 adds its digit sum (l\10 + l-10). Example: "18" keeps
    ''' check 8, doubles 1 to 2, and 10 - 2 = 8 matches.
    ''' </summary>
    Private Function VerifyCreditCard(ByVal cardnumber As String) As Boolean

        Dim rc As Integer
        Dim i As Integer 'rc check
        Dim sum As Integer
        Dim l As Integer 'woking asset
        Dim cn As String
        cn = Trim(cardnumber)
        If Not IsNumeric(cn) Then
            Return False
        End If
        'check val
        If Len(cn) Mod 2 <> 0 Then
            cn = "0" & cn
        End If
        rc = CInt(cn.Substring(Len(cn) - 1, 1))
        cn = cn.Substring(0, Len(cn) - 1)
        sum = 0
        For i = 1 To Len(cn)
            If i Mod 2 = 1 Then
                l = CInt(Mid$(cn, i, 1)) * 2
                If l > 9 Then
                    sum = sum + (l \ 10 + (l - 10))
                Else
                    sum = sum + l
                End If
            Else
                sum = sum + CInt(Mid$(cn, i, 1))
            End If
        Next i
        i = 10 - (sum Mod 10)
        If i = 10 Then
            i = 0
        End If

        If rc = i Then
            Return True
        End If
        Return False

    End Function

    Private Sub checkCreditCardNo()
        If String.IsNullOrEmpty(Me.creditcardno) Then Return

        Dim s As String
        Dim i As Integer
        Dim og As String

        og = ""
        ' Keeps only digits, so spaces or dashes are ignored. An empty number returns earlier and
        ' leaves any previous error in place.
        For i = 1 To Len(Me.creditcardno)
            s = Mid$(Me.creditcardno, i, 1)
            If IsNumeric(s) Then og = og & s
        Next i
        If og.Length = 0 Then
            Me.SetColumnError("creditcardno", "Invalid card number")
            Return
        End If

        If Not VerifyCreditCard(og) Then
            Me.SetColumnError("creditcardno", "Invalid card number")
            Return
        End If

        ' An empty message clears an error set by an earlier check.
        Me.SetColumnError("creditcardno", "")
    End Sub

    Public Sub setParent(ob As Dbmaster) Implements IDetailObject(Of Dbmaster).setParent
        Me.setCust(ob)
    End Sub

    ''' <summary>
    ''' The score is the business form's points alone, and 0 when no form is linked.
    ''' </summary>
    Public Function CreditScore() As Integer
        Dim rc As Integer = 0

        Me.loadBusinessform()
        If Me.Businessform IsNot Nothing Then
            rc = rc + Me.Businessform.points
        End If


        Return rc
    End Function

    Private Sub Dbcrapplication_AfterLoad() Handles Me.AfterLoad
        Me.checkCreditCardNo()
    End Sub
    Private Sub Dbcrapplication_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        Me.edit_userno = Me._ddx.ActiveUserNo()
        Me.edit_date = Date.Today
    End Sub

    Private _settingPaydateFromPayday As Boolean

    Private Sub Dbcrapplication_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "creditcardno" Then
            checkCreditCardNo()
        End If

        ' The flag stops a pay date derived from the payday from overwriting that payday. For
        ' example, payday 31 in a 30-day month yields day 30, which would otherwise reset the
        ' payday to 30.
        If e.PropertyName = "employer_salary_paydate" And Me.employer_salary_paydate IsNot Nothing And Not _settingPaydateFromPayday Then
            Me.employer_salary_payday = Me.employer_salary_paydate.Value.Day
        End If

        If e.PropertyName = "employer_salary_payday" And Me.employer_salary_payday > 0 Then
            _settingPaydateFromPayday = True
            Try
                Me.employer_salary_paydate = DateSerial(Date.Today.Year, Date.Today.Month, Math.Min(CInt(Me.employer_salary_payday), Date.DaysInMonth(Date.Today.Year, Date.Today.Month)))
            Finally
                _settingPaydateFromPayday = False
            End Try
        End If
    End Sub


End Class
End Namespace
