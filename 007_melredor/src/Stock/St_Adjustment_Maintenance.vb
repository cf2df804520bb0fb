' Runs two data repairs on stock ledger rows, in a fixed order. First, any negative credit is made
' positive. Then, adjustment lines that changed only the cost price (quantity difference 0) are
' found, and the matching single-unit ledger rows that left zero on hand are reset to the
' adjustment's cost price or deleted. Each stock item is repaired in its own save, with a global
' on hand check around it. A mismatch rolls back that item and stops the whole run.
Imports melredor.DD.DataSchema
Imports melredor.Queries
Imports System.Windows.Forms
Imports AppCore.Utils
Imports AppCore

Namespace Stock

   Public Class St_Adjustment_Maintenance
      Inherits DataTaskBase

      Public Overrides ReadOnly Property TaskName As String
         Get
            Return "Stock Adjustment Maintenance"
         End Get
      End Property
      Public Overrides Sub Setup(ByVal dtc As DataTaskController)

      End Sub

      Private Sub FixCostPriceAdjustmentOnZeroOnHand(ByVal ddx As MelreDorContext)

         ReportProgress(0,
                        "Fix Cost Price On Zero On Hand")

         Try

            ' The options ask Firebird for a write transaction that waits up to 3 seconds for
            ' locks, at consistency isolation.
            Dim options As New FirebirdSql.Data.FirebirdClient.FbTransactionOptions
            options.TransactionBehavior = FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Write + FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Wait + FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Consistency
            options.WaitTimeout = New TimeSpan(0, 0, 3)

            ' This takes one row per stock item, warehouse, date and audit number. When lines in a
            ' group differ, the highest cost price among them is used as the target.
            Dim data = ddx.getSQLvalues(<sql><![CDATA[
select ST_ADJUSTMENT_DETAIL.stockno,max(costprice) as costprice,ST_ADJUSTMENT.warehouseno,ST_ADJUSTMENT.DATUM,ST_ADJUSTMENT.AUDITNO from ST_ADJUSTMENT_DETAIL 
left join ST_ADJUSTMENT on (ST_ADJUSTMENT_DETAIL.STADJNO = ST_ADJUSTMENT.STADJNO)
left join STMASTER on (ST_ADJUSTMENT_DETAIL.STOCKNO = STMASTER.STOCKNO)
where QUANTITYDIFF = 0 and COSTPRICE <> CURRENT_COSTPRICE
and STMASTER.IS_LABOUR <> 1 and STMASTER.SERVICEITEM <> 1
and ST_ADJUSTMENT.AUDITNO is not null
group by ST_ADJUSTMENT_DETAIL.stockno,ST_ADJUSTMENT.warehouseno,ST_ADJUSTMENT.DATUM,ST_ADJUSTMENT.AUDITNO
order by ST_ADJUSTMENT.AUDITNO,ST_ADJUSTMENT_DETAIL.stockno
                                          ]]></sql>.Value)

            Dim total As Integer = data.Count
            Dim completed As Integer = 0
            Dim changed As Integer = 0

            For Each row In data

               completed += 1

               ReportProgress(0,
                              String.Format("Fix Cost Price On Zero On Hand - check row {0} of {1} [changed:{2}]",
                                            completed,
                                            total,
                                            changed))

               Dim auditno = row("auditno")

               Dim stockno = row("stockno")
               Dim warehouseno = row("warehouseno")
               Dim datum = row("datum")

               Dim costprice = row("costprice")


               ' Each result row is handled in its own save, so rows before a failure stay
               ' committed.
               ddx.BeginSave(True, , , options)

               ' Global on hand is taken before any edit; the same call at the end must return
               ' this value again.
               Dim onhand_start = StMasterStatic.Calculate_StockOnHand(ddx,
                                              stockno,
                                              Nothing,
                                              Nothing,
                                              Nothing,
                                              Nothing)

               Dim delRows As New List(Of Stdetail)

               For Each sd In ddx.AllWhere(Of Stdetail)(New With {auditno, stockno})

                  ' Only rows moving exactly one unit are considered, for example a qty of -1 or
                  ' 1.
                  If Math.Abs(sd.qty) <> 1 Then
                     'more than 1 qty the costprice on 0 qty won;t have any effect on cost
                     Continue For
                  End If

                  ' This is on hand for the row's own warehouse, passing the adjustment date and
                  ' the row's audit number.
                  Dim on_hand = StMasterStatic.Calculate_StockOnHand(ddx,
                                                                     stockno,
                                                                     sd.warehouseno,
                                                                     datum,
                                                                     Nothing,
                                                                     sd.auditno)

                  If on_hand <> 0 Then
                     Continue For 'if there is something on hand for that warehouse or globally we can leave
                  End If

                  ' A row in the adjustment's warehouse is repriced; a row in any other warehouse
                  ' is queued for deletion.
                  If sd.warehouseno = warehouseno Then

                     Dim diff = Math.Abs(sd.costprice - costprice)

                     If diff > 0 Then

                        sd.costprice = costprice

                        ' Only the side that already holds a positive amount is rewritten. For
                        ' example, a row with qty -1, credit 5 and a new price of 7 gets credit 1
                        ' × 7 = 7.
                        If sd.credit > 0 Then
                           sd.credit = Math.Abs(sd.qty) * sd.costprice
                        End If

                        If sd.debit > 0 Then
                           sd.debit = Math.Abs(sd.qty) * sd.costprice
                        End If

                        ddx.Save(sd)

                        changed += 1

                     End If

                  Else

                     delRows.Add(sd)

                     changed += 1

                  End If

               Next

               ' Deletes wait until the enumeration is finished, so the rows being walked are not
               ' altered mid-loop.
               For Each row1 In delRows

                  ddx.Delete(row1)

               Next

               Dim onhand_end = StMasterStatic.Calculate_StockOnHand(ddx,
                                                                               stockno,
                                                                               Nothing,
                                                                               Nothing,
                                                                               Nothing,
                                                                               Nothing)

               If onhand_start <> onhand_end Then
                  ' Throwing here sends control to the Catch below, which rolls back the current
                  ' item's save and rethrows, ending the run.
                  Throw New InvalidBizException(String.Format("FixCostPriceAdjustmentOnZeroOnHand:Global On Hand Changed After Fix (before:{0}|after:{1}) StockNo:{2} - Reverting Fix",
                                                              onhand_start,
                                                              onhand_end,
                                                              stockno))
               End If

               ddx.EndSave(False)

               ' Cancellation is checked only after an item's save has ended, so a stop never
               ' leaves an item half repaired.
               If CancellationRequested Then Exit For

            Next

         Catch ex As Exception

            ddx.RollbackTransaction()
            Throw

         Finally


         End Try

      End Sub

      Private Sub FixNegativeCreditStDetail(ByVal ddx As MelreDorContext)

         ReportProgress(0,
                        "Fix Negative Credit StDetail")

         ' This runs first because the later repair rewrites credit only when credit > 0; a
         ' negative credit would be skipped there.
         ddx.runSQL("update stdetail set CREDIT = abs(credit) where credit < 0")

      End Sub

      Public Overrides Sub Run(ByVal ddx As MelreDorContext)

         FixNegativeCreditStDetail(ddx)

         FixCostPriceAdjustmentOnZeroOnHand(ddx)

      End Sub

   End Class

End Namespace
