' Deletes job card detail lines that have no matching line on the job card's invoice. Run queries
' job card/invoice pairs and loads both sets of details. It pairs each job card line with at most
' one invoice line whose stock number, quantity, discount and price are equal, as Same decides.
' Unpaired job card lines are deleted in one save per job card.
Imports AppCore
Imports melredor.Invoice
Imports melredor.Queries

Namespace Jobcard_.Fixes
Public Class FixJobcardDeletedLines
    Inherits DataTaskBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Fix Jobcard Deleted Lines - not deleted"

        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim q As New debug_jobcard_totals_qry(ddx)
        ' Only rows with a non-null invoiceno are processed, because each job card needs an
        ' invoice to compare against.
        q.AddWhere("invoiceno", "is not ", Nothing)
        q.Run()

        Dim ct = TaskController.cts.Token
        For Each row In q.List
            Dim anyMatched As Boolean
            ReportTaskProgressNonPerc(q.List.Count, q.List.IndexOf(row), "Processing...")
            Dim jc = ddx.Load(Of Jobcard)(row.jobno)
            jc.Details.Load(Nothing, False)
            Dim inv = ddx.Load(Of Inv_Invoice)(row.invoiceno)
            inv.Details.Load(Nothing, False)

            Dim jcHashes As New HashSet(Of String)
            Dim jcqtys As New Dictionary(Of Integer, Integer)
            For Each j In jc.Details
                jcHashes.Add(hash(j))
                If Not jcqtys.ContainsKey(j.stockno) Then jcqtys(j.stockno) = 0
                jcqtys(j.stockno) += 1
            Next

            Dim iHashes As New HashSet(Of String)
            For Each row2 In inv.Details
                iHashes.Add(hash(row2))
            Next

            Dim jcRemain2 As New HashSet(Of String)(iHashes)
            jcRemain2.SymmetricExceptWith(jcHashes)

            Dim toDelete As New List(Of Jobdetails)
            Dim usedInv As New HashSet(Of Inv_Invoice_Detail)
            anyMatched = False

            ' Pairing is greedy in detail order: each job card line claims the first equal invoice
            ' line that no earlier job card line has claimed.
            For Each jObj In jc.Details
                anyMatched = False
                For Each iObj In inv.Details
                    ' Once this job card line has a match, the Not anyMatched guard stops it from
                    ' claiming another invoice line, though the inner loop still visits the rest.
                    If Same(jObj, iObj) And Not anyMatched Then

                        ' Each invoice line is used once, so three identical job
                        ' card lines against two invoice lines keep two and delete the third.
                        If usedInv.Add(iObj) Then
                            anyMatched = True
                        End If

                    End If
                Next

                If Not anyMatched Then
                    toDelete.Add(jObj)
                End If
            Next


            ' The save is begun and ended for every job card, even when toDelete is empty.
            ddx.BeginSave(False, False, Nothing, Nothing)
            For Each jo In toDelete
                jc.Details.DeleteItem(ddx, jo)
            Next
            ddx.EndSave(False)


            ' Cancellation is checked only after the save, so the job card in progress is always
            ' finished first.
            If ct.IsCancellationRequested Then Exit For
        Next

    End Sub

    ''' <summary>
    ''' Fields are compared exactly, with the unit price not rounded as it is in hash.
    ''' </summary>
    Private Function Same(jd As Jobdetails, row As Inv_Invoice_Detail) As Boolean

        If jd.stockno <> row.stockno Then Return False


        If jd.quantity <> row.quantity Then Return False

        If jd.discount_perc <> row.discount_perc Then Return False

        If jd.unitprice_exc <> row.unitprice_exc Then Return False

        Return True
    End Function

    ''' <summary>
    ''' The key covers the four fields that Same compares, with the price passed through
    ''' Utils.SmartRoundPreferRoundNumber to 2 places.
    ''' </summary>
    Private Function hash(jd As Jobdetails) As String
        Dim dict As New Dictionary(Of String, Object)
        dict("stockno") = jd.stockno
        dict("quantity") = jd.quantity
        dict("discount_perc") = jd.discount_perc
        dict("unitprice_exc") = Utils.SmartRoundPreferRoundNumber(jd.unitprice_exc, 2)

        Return New ServiceStack.Text.TypeSerializer(Of Dictionary(Of String, Object))().SerializeToString(dict)

    End Function

    Private Function hash(row As Inv_Invoice_Detail) As String

        Dim dict As New Dictionary(Of String, Object)
        dict("stockno") = row.stockno
        dict("quantity") = row.quantity
        dict("discount_perc") = row.discount_perc
        dict("unitprice_exc") = Utils.SmartRoundPreferRoundNumber(row.unitprice_exc, 2)

        Return New ServiceStack.Text.TypeSerializer(Of Dictionary(Of String, Object))().SerializeToString(dict)

    End Function

    ''' <summary>
    ''' Setup does nothing for this task; all of its work happens in Run.
    ''' </summary>
    Public Overrides Sub Setup(dtc As DataTaskController)

    End Sub
End Class
End Namespace
