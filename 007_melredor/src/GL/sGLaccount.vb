' Models one general-ledger account as a node in a tree of child accounts, each holding its own
' debit and credit. Calc walks the tree depth first: it nets each node's own amounts, then adds up
' the children's netted sums and raw, un-netted sums into this node's totals. The difference
' properties on the sums are only meaningful after Calc has run on the root. Name, Debit and
' Credit report changes through PropertyHasChanged, but the sum properties do not.
Imports melredor.FB

Namespace GL

Public Class sGLaccount
    Inherits DDBaseSimple

    Private _name As String
    Private _debit As Decimal
    Private _credit As Decimal
    Private _sumDebit As Decimal
    Private _sumCredit As Decimal
    Private _acctype As String

#Region "Properties"

    ''' <summary>
    ''' Sub-accounts rolled up by Calc; Nothing entries are skipped there.
    ''' </summary>
    Public WithEvents Children As ComponentModel.BindingList(Of sGLaccount) = New ComponentModel.BindingList(Of sGLaccount)

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
            PropertyHasChanged("name")
        End Set
    End Property
    Public Property RawDebit As Decimal
    Public Property RawCredit As Decimal

    Public Property Debit As Decimal
        Get
            Return _debit
        End Get
        Set(value As Decimal)
            ' A notification is raised only when the value really changes.
            If _debit <> value Then
                _debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property
    Public Property Credit As Decimal
        Get
            Return _credit
        End Get
        Set(value As Decimal)
            If _credit <> value Then
                _credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property
    Public Property SumDebit As Decimal
        Get
            Return _sumDebit
        End Get
        Set(value As Decimal)
            _sumDebit = value
        End Set
    End Property
    Public Property SumCredit As Decimal
        Get
            Return _sumCredit
        End Get
        Set(value As Decimal)
            _sumCredit = value
        End Set
    End Property
    Public Property AccType As String
        Get
            Return _acctype
        End Get
        Set(value As String)
            ' Null or whitespace-only input is stored as given; anything else is trimmed first.
            If Not String.IsNullOrWhiteSpace(value) Then
                value = value.Trim()
            End If
            _acctype = value
        End Set
    End Property
    Public Property AccTypeCode As String
    Public Property AccTypeSection As String
    Public Property Sorter As Integer
    Public Property AccountNo As Integer
    Public Property ParentAccountNo As Integer?
    Public Property CPath As String
    Public Property AddionalAccountCode As String
    Public ReadOnly Property SumCreditMinDebit As Decimal
        Get
            ' Multiplying by 1 leaves the value unchanged, so this is SumCredit minus SumDebit,
            ' e.g. credit 30 and debit 50 give -20.
            Return SumCredit * 1 - SumDebit
        End Get
    End Property
    Public ReadOnly Property SumDebitMinCredit As Decimal
        Get
            Return SumDebit - SumCredit
        End Get
    End Property
    Public ReadOnly Property CreditMinDebit As Decimal
        Get
            Return Credit - Debit
        End Get
    End Property
    Public ReadOnly Property DebitMinCredit As Decimal
        Get
            Return Debit - Credit
        End Get
    End Property
    ''' <summary>
    ''' Leaves at most one side nonzero and overwrites Debit and Credit, e.g. Debit 100 and Credit
    ''' 30 become Debit 70 and Credit 0, while equal amounts both become 0. Once netted, a second
    ''' call changes nothing.
    ''' </summary>
    Private Sub Nett()
        If Credit > Debit Then
            Credit = Credit - Debit
            Debit = 0
        Else
            Debit = Debit - Credit
            Credit = 0
        End If
    End Sub

#End Region

    Public Property RawSumDebit As Decimal

    Public Property RawSumCredit As Decimal

    Public Sub Calc()
        Nett()
        ' Netted totals start from this node's own netted amounts; the raw totals start from
        ' RawDebit and RawCredit, which Nett leaves untouched.
        Dim totalDebit As Decimal = Debit, totalCredit As Decimal = Credit
        Dim d As Decimal = RawDebit, c As Decimal = RawCredit
        For Each account As sGLaccount In Children
            If account Is Nothing Then
                Continue For
            End If
            ' The child is calculated first, so its sums already include its own subtree before
            ' they are added here.
            account.Calc()
            totalDebit += account.SumDebit
            totalCredit += account.SumCredit
            d += account.RawSumDebit
            c += account.RawSumCredit
        Next
        SumCredit = totalCredit
        SumDebit = totalDebit
        RawSumCredit = c
        RawSumDebit = d
    End Sub
End Class
End Namespace
