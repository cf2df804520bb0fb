Namespace Customer
''' <summary>
''' Allocation for customers of allocation type Linked: every amount a credit settles on a debit
''' is held as a DBDETAILLINKEDALLOCATION link between the two ledger lines. Retrieve builds the
''' tree of ledger lines and their links, AutoAllocate links what is left of each credit to the
''' open debits oldest first, Save writes the new links and the debits' allocations.
''' </summary>
Public Class LinkedAllocation
    Public ReadOnly Property custno As Integer
    Public Property Debits As New List(Of dbdetailLinked)
    Public Property Credits As New List(Of dbdetailLinked)
    Private ReadOnly _newlinks As New List(Of Dbdetaillinkedallocation)
    Private ReadOnly _added As New Dictionary(Of dbdetailLinked, Decimal)

    Public Sub New(custno As Integer)
        Me.custno = custno
    End Sub

    ''' <summary>
    ''' Loads the customer's ledger lines, oldest first, and their links. A line counts as allocated
    ''' by the larger of its stored allocations and the sum of its links.
    ''' </summary>
    Public Sub Retrieve(ddx As MelreDorContext)
        Debits.Clear()
        Credits.Clear()
        Dim byno As New Dictionary(Of Integer, dbdetailLinked)
        Dim dq As New MelreDorQuery(Of Dbdetail)(ddx)
        dq.AddWhere("custno", custno)
        dq.AddOrderBy("dbdate ASC,auditno asc")
        dq.Run()
        For Each d In dq.List
            Dim row As New dbdetailLinked(ddx, d)
            byno(d.dbdetailno) = row
            If d.debit > 0 Then
                Debits.Add(row)
            ElseIf d.credit > 0 Then
                Credits.Add(row)
            End If
        Next

        Dim lq As New MelreDorQuery(Of Dbdetaillinkedallocation)(ddx)
        lq.AddWhere("custno", custno)
        lq.Run()
        Dim linked As New Dictionary(Of dbdetailLinked, Decimal)
        For Each lnk In lq.List
            Dim dr As dbdetailLinked = Nothing, cr As dbdetailLinked = Nothing
            If lnk.debit_detailno.HasValue Then byno.TryGetValue(lnk.debit_detailno.Value, dr)
            If lnk.credit_detailno.HasValue Then byno.TryGetValue(lnk.credit_detailno.Value, cr)
            If dr IsNot Nothing Then linked(dr) = linked.ValueOrDefault(dr, 0D) + lnk.allocation_debit
            If cr IsNot Nothing Then linked(cr) = linked.ValueOrDefault(cr, 0D) + lnk.allocation_credit
            If dr IsNot Nothing AndAlso cr IsNot Nothing Then
                dr.LinkedCredits.Add(cr)
                cr.LinkedDebits.Add(dr)
            End If
        Next
        For Each row In Debits.Concat(Credits)
            row._tmpAlloc = Math.Min(row.Debit + row.Credit, Math.Max(row.DBD.allocations, linked.ValueOrDefault(row, 0D)))
        Next
    End Sub

    ''' <summary>
    ''' Spreads what is left of each credit, oldest credit first, over the open debits, oldest first.
    ''' For example, credits 50 and 80 against debits 100 and 40 link 50 then 50 to the first debit
    ''' and 30 to the second.
    ''' </summary>
    Public Sub AutoAllocate(ddx As MelreDorContext)
        Dim reason As String = "Auto " & Date.Now.Date.ToString("yyyy/MM/dd")
        For Each cr In Credits
            For Each dr In Debits
                If cr.Outstanding <= 0 Then Exit For
                If dr.Outstanding <= 0 Then Continue For
                Dim amt = Math.Min(cr.Outstanding, dr.Outstanding)
                Dim lnk As New Dbdetaillinkedallocation
                lnk.debit_detailno = dr.DBD.dbdetailno
                lnk.credit_detailno = cr.DBD.dbdetailno
                lnk.custno = custno
                lnk.allocation_debit = amt
                lnk.allocation_credit = amt
                lnk.reason = reason
                _newlinks.Add(lnk)
                dr.tmpAlloc += amt
                cr.tmpAlloc += amt
                dr.LinkedCredits.Add(cr)
                cr.LinkedDebits.Add(dr)
                dr.tmpAllocReason.Add(reason)
                _added(dr) = _added.ValueOrDefault(dr, 0D) + amt
            Next
        Next
    End Sub

    ''' <summary>
    ''' Saves the links made by AutoAllocate and raises each debit's allocations by what it was given,
    ''' never past its debit.
    ''' </summary>
    Public Sub Save(ddx As MelreDorContext)
        For Each lnk In _newlinks
            ddx.Save(lnk)
        Next
        _newlinks.Clear()
        For Each kv In _added
            Dim d = kv.Key.DBD
            d.allocations = Math.Min(d.debit, d.allocations + kv.Value)
            If String.IsNullOrWhiteSpace(d.allocationnote) Then
                d.allocationnote = kv.Key.tmpAllocReason.LastOrDefault
            Else
                d.allocationnote &= " (" & kv.Key.tmpAllocReason.LastOrDefault & ")"
            End If
            ddx.Save(d)
        Next
        _added.Clear()
    End Sub
End Class
End Namespace
