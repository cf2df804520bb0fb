' Runs a data task over customer detail rows, optionally limited to a date window, and sets each
' invoice-module row's invoice paid flag from its PartlyPaid value. ForDateRange builds an
' instance holding the window, the query override applies it, and Process acts on each returned
' row.
Namespace Customer
''' <summary>
''' Client side flagging of miscellaneous settings for customer detail activity
''' </summary>
Public Class CustomerDetailTasks
    Inherits DataTask(Of Dbdetail)

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Customer Detail"
        End Get
    End Property

    Public Shared Function ForDateRange(fromdate As Date?, todate As Date?) As CustomerDetailTasks
        Dim ob As New CustomerDetailTasks
        ob.DateRangeBegin = fromdate
        ob.DateRangeEnd = todate
        Return ob

    End Function

    Protected Overrides Function CreateMelreDorQuery(ByVal ddx As MelreDorContext) As MelreDorQuery(Of Dbdetail)
        Dim qry As MelreDorQuery(Of Dbdetail) = MyBase.CreateMelreDorQuery(ddx)
        ' The filter is skipped only when both bounds are Nothing; a single set bound is still
        ' passed along with the empty one.
        If DateRangeBegin.HasValue Or DateRangeEnd.HasValue Then
            qry.AddWhereBetweenDates("dbdate", DateRangeBegin, DateRangeEnd)
        End If
        Return qry
    End Function

    Protected Overrides Sub Process(ob As Dbdetail, ddx As MelreDorContext)
        If ob.module_ = "INV" Then
            ' A PartlyPaid of zero marks the invoice paid, and any other value clears the flag, so
            ' each run rewrites the flag for every INV row it sees.
            If ob.PartlyPaid = 0 Then
                ddx.runSQL("UPDATE Inv_Invoice SET is_paid = 1 WHERE auditno = @auditno", New With {.auditno = ob.auditno})
            Else
                ddx.runSQL("UPDATE Inv_Invoice SET is_paid = 0 WHERE auditno = @auditno", New With {.auditno = ob.auditno})

            End If
        End If
    End Sub

    Public DateRangeBegin As Date?

    Public DateRangeEnd As Date?
End Class
End Namespace
