' Wraps a ledger row as an editable line for matching debits against credits. The constructors
' copy amounts, dates and references from a Dbdetail or from another line, give each line a fresh
' tmpID, and work out an age in days. Each line keeps lists of linked opposite-side lines, a
' pending allocation and the reasons for it. Outstanding reflects the pending amount, while
' CalcOutstanding reflects the linked lines.
Imports AppCore
Namespace Customer
Public Class dbdetailLinked
    Inherits DDBaseSimple


    Public Property Modu As String
    Public Property Age As String
    Public Property Datum As Date
    Public Property DocRefNo As String
    Public Property Reference As String
    Public Property Description As String
    Public Property Debit As Decimal
    Public Property Credit As Decimal
    ''' <summary>
    ''' Reads and writes the wrapped row's allocation note, so DBD must be set; the parameterless
    ''' constructor leaves it Nothing.
    ''' </summary>
    Public Property Note As String
        Get
            Return Me.DBD.allocationnote

        End Get
        Set(value As String)
            Me.DBD.allocationnote = value
            Me.PropertyHasChanged("Note")
        End Set
    End Property
    Public ReadOnly Property ClerkName As String
        Get
            Return Me.DBD.ClerkName

        End Get

    End Property
    Public Property LinkedDebits As New List(Of dbdetailLinked)
    Public Property LinkedCredits As New List(Of dbdetailLinked)
    Public Property tmpID As String
    Public Property tmpParentID As String
    Public Property tmpAllocReason As New List(Of String)
    Public Property DBD As Dbdetail
    Public _tmpAlloc As Decimal = 0D

    Public Property tmpAlloc As Decimal
        Get
            Return _tmpAlloc
        End Get
        Set(value As Decimal)
            If _tmpAlloc <> value Then
                _tmpAlloc = value
                Me.PropertyHasChanged("tmpAlloc")
            End If
        End Set
    End Property
    Public HideOutstanding As Boolean = False
    ''' <summary>
    ''' Adds both sides and takes off the pending allocation: debit 100, credit 0 and tmpAlloc 40
    ''' give 60. HideOutstanding reports 0 instead.
    ''' </summary>
    Public ReadOnly Property Outstanding As Decimal
        Get
            If Me.HideOutstanding Then
                Return 0D
            End If
            Dim rc As Decimal
            rc = (Me.Debit + Me.Credit) - (Me.tmpAlloc)
            Return rc
        End Get

    End Property
    Sub New()
        MyBase.New()
    End Sub

    Sub New(ddx As MelreDorContext, sourceDetail As Dbdetail)
        MyBase.New()
        Me.tmpID = AppCore.Utils.UUID()
        Me.Debit = sourceDetail.debit
        Me.Credit = sourceDetail.credit
        Me.Modu = sourceDetail.module_
        Me.Description = sourceDetail.description
        Me.Datum = sourceDetail.dbdate.GetValueOrDefault()
        Me.DocRefNo = sourceDetail.docrefno
        Me.Reference = sourceDetail.reference
        ' An empty reference falls back to the order number, for example "orderno:123".
        If String.IsNullOrEmpty(Me.Reference) And Not String.IsNullOrEmpty(sourceDetail.orderno) Then
            Me.Reference = String.Format("orderno:{0}", sourceDetail.orderno)
        End If
        Me.DBD = sourceDetail
        Dim ageDays As Integer = 0
        ' Without a date, Datum stays at Date's default value and the age reads "0 Days".
        If sourceDetail.dbdate IsNot Nothing Then
            ageDays = DbMasterExtended.DateToAge(ddx, sourceDetail.dbdate.Value, Date.Today)
        End If

        Me.Age = String.Format("{0} Days", ageDays)
    End Sub
    ''' <summary>
    ''' The copy shares DBD and the tmpAllocReason list with its source, but it starts with empty
    ''' linked lists and no tmpParentID.
    ''' </summary>
    Sub New(source As dbdetailLinked)
        MyBase.New()
        Me.tmpID = AppCore.Utils.UUID()
        Me.Debit = source.Debit
        Me.Credit = source.Credit
        Me.Modu = source.Modu
        Me.Description = source.Description
        Me.Datum = source.Datum
        Me.DocRefNo = source.DocRefNo
        Me.Reference = source.Reference
        Me.DBD = source.DBD
        Me.Age = source.Age
        Me.tmpAlloc = source.tmpAlloc
        Me.tmpAllocReason = source.tmpAllocReason
    End Sub
    ''' <summary>
    ''' A debit line sums its linked credits and a credit line sums its linked debits, capped at the
    ''' line's own amount. Example: debit 100 with linked credits 30 and 90 gives min(100, 120) =
    ''' 100, so 0 remains.
    ''' </summary>
    Function CalcOutstanding() As Decimal
        Dim unalloc As Decimal = 0
        If Me.Debit > 0 Then
            For Each cr In Me.LinkedCredits

                unalloc += cr.Credit
            Next
            unalloc = Math.Min(Me.Debit, unalloc)
            Return Me.Debit - unalloc
        End If
        For Each dr In Me.LinkedDebits

            unalloc += dr.Debit
        Next
        unalloc = Math.Min(Me.Credit, unalloc)
        Return Me.Credit - unalloc

    End Function
    ''' <summary>
    ''' Matches by dbdetailno in both lists and iterates copies, so removal is allowed mid-loop.
    ''' Clearing tmpAllocReason also clears it for lines copied from this one, because they share
    ''' the list.
    ''' </summary>
    Sub RemoveLinked(ByRef row As dbdetailLinked)
        For Each rw In Me.LinkedCredits.ToList
            If rw.DBD.dbdetailno = row.DBD.dbdetailno Then
                Me.LinkedCredits.Remove(rw)
            End If
        Next
        For Each rw In Me.LinkedDebits.ToList
            If rw.DBD.dbdetailno = row.DBD.dbdetailno Then
                Me.LinkedDebits.Remove(rw)
            End If
        Next
        Me.tmpAllocReason.Clear()

    End Sub
End Class
End Namespace
