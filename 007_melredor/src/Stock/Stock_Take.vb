' Builds, maintains and posts a stock take: a header tied to a warehouse, plus detail lines that
' hold the on-hand and counted quantities for each stock item, and for each lot where lots apply.
' Lines come either from an explicit list of stock numbers (forList) or from a stock query, which
' uses a bulk SQL insert followed by a per-line refresh (forQuery). Both paths first delete the
' take's existing lines and report their status through CreateProgress. Process validates the
' take, checks that the database agrees with the in-memory differences, and then writes stock
' movements, serial updates, grouped GL entries and the posted flags in one transaction. After
' that it recalculates stock levels and lot warehouse levels in separate transactions. The
' remaining members provide document images, display helpers and variance percentages over the
' loaded lines.
Imports melredor.DD
Imports melredor.DD.Stock
Imports AppCore
Imports melredor.GL
Imports melredor.Common
Imports FirebirdSql.Data.FirebirdClient

Namespace Stock
Public Class Stock_Take
    Inherits melredor.DD.Stock.Stock_Take
    Implements IHasDocImage, IHasDocImageHelperSupport

    ''' <summary>
    ''' When True, forQuery fills new lines with each item's buying unit instead of its main unit.
    ''' forList and Process do not read this flag.
    ''' </summary>
    Public Property UseBuyingUnits As Boolean

    ''' <summary>
    ''' Prepares a new, unsaved take. It stores the context for later lazy loads, stamps the
    ''' generation date and the creating user, marks the detail list as belonging to a new master,
    ''' and defaults the warehouse from the context.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        date_generated = Date.Now
        createdbyno = ddx.ActiveUserNo
        Me.Details.NewMaster()
        warehouseno = ddx.DefaultWarehouseno
        UseBuyingUnits=False '64ui
    End Sub

    ''' <summary>
    ''' Both child lists are linked to this header through the takeno column. Images backs the
    ''' document-image interface, and Details holds the count lines that every calculation below
    ''' iterates.
    ''' </summary>
    Public WithEvents Images As New MelreDorDetailBindingList(Of Stock_Take, Stock_Take_Image)("takeno", Me, Nothing)
    Public WithEvents Details As New MelreDorDetailBindingList(Of Stock_Take, Stock_Take_Detail)("takeno", Me, Nothing)

    ''' <summary>
    ''' Reloads Details through the stored context and refreshes each line from the stock master.
    ''' Nothing is saved here. The progress counter is raised before it is incremented, so a 3-line
    ''' take reports 0, 1 and 2 of 3.
    ''' </summary>
    Public Overridable Sub UpdateFromStMaster()
        Dim rowcount As Integer = 0
        Details.Load(_ddx)
        Dim total As Integer = Details.Count
        For Each t In Details
            t.UpdateFromStmaster()
            RaiseEvent CreateProgress($"UpdateFromStmaster: {rowcount} of {total}")
            rowcount += 1
        Next
    End Sub

    ''' <summary>
    ''' Raised by the line-building methods with free-text status messages.
    ''' </summary>
    Public Event CreateProgress(ByVal msg As String)

    ''' <summary>
    ''' The warehouse is checked before anything touches the database. The header is saved in the
    ''' same save as the delete and the inserts, and its takeno scopes both. Lines are added in list
    ''' order, so a stock number listed twice produces two lines.
    ''' </summary>
    Public Sub forList(ddx As MelreDorContext, ByVal stocknos As List(Of Integer))
        'add selected Items

        If warehouseno Is Nothing Then
            Throw New InvalidBizException("Warehouse Required")
        End If

        ' Any failure rolls back the whole save, including the header save and the delete of old
        ' lines, then rethrows with the stack trace kept.
        Try

            RaiseEvent CreateProgress("Creating...")
            ddx.BeginSave()
            ddx.Save(Me)

            'remove existing items
            ddx.runSQL("delete from Stock_Take_Detail where takeno=@takeno", New With {takeno})


            ' Incremented before reporting, so messages run from 1 of N to N of N.
            Dim row_count As Integer = 0

            For Each st In stocknos
                row_count += 1

                RaiseEvent CreateProgress($"Adding {row_count} of {stocknos.Count}")

                Dim td = New Stock_Take_Detail
                td.Init(ddx)
                td._ddx = ddx
                td.setTake(Me)
                td.stockno = st
                td.loadStock()

                ' New lines always use the item's main unit here, whatever UseBuyingUnits says.
                td.unitno = td.Stock.main_unitno
                td.UpdateFromStmaster()
                td.UpdateSOH()
                ' Starting counted at onhand gives every untouched line a QtyDiff of zero, so
                ' Process skips it.
                td.counted = td.onhand

                ddx.Save(td)
            Next

            RaiseEvent CreateProgress("Commit")
            ddx.EndSave()
            RaiseEvent CreateProgress("Done")

        Catch ex As Exception
            ddx.RollbackTransaction()
            Utils.PreserveStackTrace(ex)
            Throw
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' The caller's query object is narrowed in place to exclude nsiitem and serviceitem rows, so a
    ''' caller that reuses it keeps these filters.
    ''' </summary>
    Public Sub forQuery(ByVal qry As MelreDorQuery(Of Stmaster), ddx As MelreDorContext)

        'add selected Items
        Dim ns As XNamespace = ""
        ' The XElement serves only as a holder for the multi-line SQL literal, which is read back
        ' through Value.
        Dim childname = ns.GetName("sql")

        If warehouseno Is Nothing Then
            Throw New InvalidBizException("Warehouse Required")
        End If

        _ddx = ddx
        qry.AddWhere("nsiitem", False)
        qry.AddWhere("serviceitem", False)


        ' Counted after the filters are added. An empty result fails before any write happens.
        If qry.Count() = 0 Then
            Throw New SmartIntegrityFailException("No Items Match Criteria")
        End If


        Try

            RaiseEvent CreateProgress("Creating...")
            ddx.BeginSave()
            ddx.Save(Me)

            'remove existing items
            ddx.runSQL("delete from Stock_Take_Detail where takeno=@takeno", New With {takeno})


            ' One line is inserted per matching item. For an item with active lot rows under the
            ' lot-tracking condition, the left join yields one line per lot instead, so an item
            ' with two active lots gets two lines. Each of those lines starts with the item-level
            ' instock as both onhand and counted until the refresh below runs.
            Dim sql = New XElement(childname)
            sql.Add("
INSERT INTO Stock_Take_Detail (stockno,onhand,counted,takeno,unitno,lotno,lot_reference)
SELECT 
st.stockno,st.instock,st.instock,@takeno,st.main_unitno,stock_lot.lotno,STOCK_LOT.LOT_REFERENCE
FROM Stmaster as st 
left join STOCK_LOT on STOCK_LOT.STOCKNO=st.stockno and STOCK_LOT.""ACTIVE""=1 and IS_LOT_TRACKING=1
WHERE 
st.stockno IN (@where@) 
                  ")


            Dim SQLout As String = sql.Value

            ' The placeholder is replaced textually with the query's primary-key subselect, so the
            ' database evaluates the IN list and the stock numbers are never loaded into memory.
            SQLout = SQLout.Replace("@where@", qry.asPKSubSelect())

            ' A plain text swap of the unit column. It works because "st.main_unitno" appears once
            ' in the template.
            If UseBuyingUnits Then SQLout = SQLout.Replace("st.main_unitno", "st.buying_unitno") '64ui

            ddx.runSQL(SQLout, New With {takeno})


            ' Ends the save that holds the header, the delete and the bulk insert. The refresh
            ' below runs as separate work.
            ddx.EndSave()

            ' Drops the cached line list so the next access reloads the rows just inserted.
            Details.Unload()


            RaiseEvent CreateProgress("Updating...1")

            Dim list = ddx.getSQLScalarValuesInteger("select takedetailno from Stock_Take_Detail where takeno=@takeno", New With {takeno})

            RaiseEvent CreateProgress("Updating...2")

            ' Each task loads its line fresh through its own localddx, points it at this take,
            ' refreshes it from the stock master and SOH, resets counted to onhand and saves it.
            ' ThrowExceptions runs after RunSync so that task failures reach the catch below.
            Dim mpc As New MPCDBTaskList(Of Integer)(list,
                                                    Sub(localddx, takedetailno)
                                                        Dim d = localddx.Load(Of Stock_Take_Detail)(takedetailno)
                                                        d.setTake(Me)
                                                        d.UpdateFromStmaster()
                                                        d.UpdateSOH()
                                                        d.counted = d.onhand
                                                        localddx.Save(d)
                                                    End Sub)
            AddHandler mpc.Progress,
                 Sub(perc As Integer, msg As String)
                     RaiseEvent CreateProgress($"Update: {msg}")
                 End Sub
            mpc.UseSavepoints = True
            mpc.RunSync(ddx)
            mpc.ThrowExceptions()


            RaiseEvent CreateProgress("Saving...")


        Catch ex As Exception
            ddx.RollbackTransaction()
            Utils.PreserveStackTrace(ex)
            Throw
        End Try

        ' Reached only on success. A failure rethrows before this point.
        RaiseEvent CreateProgress("Done")

    End Sub

    ''' <summary>
    ''' Sums Amount over the lines currently in Details into the header total. An empty list gives
    ''' 0.
    ''' </summary>
    Public Sub Calc()
        Dim tot As Decimal = 0
        For Each d As Stock_Take_Detail In Me.Details
            tot += d.Amount
        Next
        total = tot
    End Sub

    Public Event ProcessProgress(ByVal perc As Integer, ByVal msg As String)

    ''' <summary>
    ''' The warehouse is checked first. The loop then stops at the first invalid line and stores a
    ''' 1-based reference in _error; if the third line fails, the message starts "Line#3[stockcode]
    ''' - ".
    ''' </summary>
    Public Function IsValid() As Boolean
        If Not warehouseno Is Nothing Then
            For Each dtl In Details
                If Not dtl.isValid Then
                    _error = $"Line#{Details.IndexOf(dtl) + 1}[{dtl.stockcode}] - {dtl.Error}"
                    Return False
                End If
            Next
        Else
            _error = "Warehouse Required"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The steps run in this order: guards, a fresh context, filtering of changed lines, a stock
    ''' group check, a concurrency check against the database, Calc, then one posting transaction.
    ''' Stock levels and lot levels are recalculated afterwards in their own transactions.
    ''' </summary>
    Public Overridable Sub Process()


        If is_processed Then
            Throw New InvalidBizException("Already Processed")
        End If
        If Not IsValid() Then
            Throw New InvalidBizException([Error])
        End If

        Dim locddx = newMelreDorContext()
        ' The take is posted through locddx, so its audit number is checked there.
        _ddx = locddx

        Dim mp As Integer = 0

        ' Only lines with a non-zero QtyDiff are posted. Because zero lines add nothing,
        ' qtydiff_sum also equals the sum over all lines.
        Dim tmpDetailList As New List(Of Stock_Take_Detail)
        Dim qtydiff_sum As Decimal = 0

        'filter items
        For Each d In Me.Details
            If d.QtyDiff <> 0 Then
                tmpDetailList.Add(d)
                qtydiff_sum += d.QtyDiff
            End If
        Next

        Dim row_count As Integer = 0
        Dim row_total As Integer = Me.Details.Count

        Dim perc As Integer = 0
        ' Every changed item needs a stock group, because its GL accounts are read from the group
        ' below. The rollback ends this save before the exception leaves.
        locddx.BeginSave()
        For Each stdetail In tmpDetailList
            row_count += 1
            ' The percentage is taken over all lines, not only the changed ones. With 10 lines of
            ' which 4 changed, this loop peaks at 40.
            perc = row_count / row_total * 100
            RaiseEvent ProcessProgress(perc, $"Checking: {row_count} of {row_total}")

            stdetail._ddx = locddx
            stdetail.loadStock()
            If stdetail.Stock.groupno Is Nothing Then
                locddx.RollbackTransaction()
                Throw New InvalidBizException($"Stock group for item:{stdetail.Stock.stcode} not set")
            End If
        Next

        locddx.EndSave()

        ' A NULL sum (no lines) becomes 0. If another session saved different counts, the totals
        ' differ and posting stops before anything is written. For example, in-memory +3 and -1
        ' give 2; if the database returns 5, the take is rejected.
        Dim total As Decimal = If(locddx.getSQLvalueDecimal("SELECT sum(counted-onhand) FROM Stock_Take_Detail WHERE takeno=@takeno", New With {takeno}), 0D)

        If total <> qtydiff_sum Then
            Throw New InvalidBizException($"Possible conflict detected due to stock take edited at same time. Total Qty Diff:{qtydiff_sum} Total Qty Diff in database:{total}")
        End If

        ' Refreshes the header total from the line Amounts before the header is saved at the end
        ' of the posting.
        Calc()

        Dim ToProcessList As New List(Of Stmaster)

        Try
            locddx.BeginSave()

            ' One audit number, module code and editdate are shared by every stock movement, GL
            ' row and the header. postdate has no time part.
            Dim auditno As Integer = locddx.getAuditNo()
            Dim module_ As String = "STAKE"
            Dim postdate = Date.Today
            Dim editdate = Date.Now

            Dim GLStock As Integer = locddx.Config.GL_Stock
            Dim GLStockAdjust As Integer = locddx.Config.GL_Stock_Adjustment

            ' The grouping objects accumulate signed amounts per GL account: posting_accList for
            ' stock accounts and negative_accList for adjustment accounts.
            Dim posting_accList As New GLGrouperClass
            Dim negative_accList As New GLGrouperClass


            Dim total_gain As Decimal = 0
            Dim total_loss As Decimal = 0

            row_count = 0
            For Each stdetail In tmpDetailList
                row_count += 1
                perc = row_count / row_total * 100
                RaiseEvent ProcessProgress(perc, $"{row_count} of {row_total}")

                ToProcessList.Add(stdetail.Stock)

                locddx.Save(stdetail)

                Dim stock_det As Stdetail
                stock_det = New Stdetail
                stock_det.auditno = auditno
                stock_det.branchno = locddx.DefaultBranchNo
                stock_det.stdate = postdate
                stock_det.stockno = stdetail.stockno

                stock_det.docrefno = takeno
                stock_det.module_ = module_
                stock_det.unitno = stdetail.unitno
                stock_det.warehouseno = warehouseno
                stock_det.lotno = stdetail.lotno

                ' The quantity keeps its sign, while debit and credit take the absolute Amount on
                ' the gain or loss side.
                stock_det.qty = stdetail.QtyDiff
                '20170531
                If stdetail.QtyDiff = 0 Then
                    stock_det.debit = Math.Abs(stdetail.Amount)
                    stock_det.credit = 0
                    stock_det.description = "Take"
                ElseIf stdetail.QtyDiff > 0 Then
                    stock_det.debit = Math.Abs(stdetail.Amount)
                    stock_det.credit = 0
                    stock_det.description = "Stock Take Gain"
                Else
                    stock_det.debit = 0
                    stock_det.credit = Math.Abs(stdetail.Amount)
                    stock_det.description = "Stock Take Loss"
                End If

                ' The unit cost is always positive. For Amount -50 and qty -5, the cost is 10.
                If stock_det.qty <> 0 Then
                    stock_det.costprice = Math.Abs(Math.Abs(stdetail.Amount) / stock_det.qty)
                End If

                stock_det.editdate = editdate
                stock_det.is_consignment = stdetail.Stock.is_consignment
                locddx.Save(stock_det)


                ' Each serial added or removed is tagged with this take. Gains only get a memo;
                ' losses are also flagged as lost.
                For Each sn In stdetail.SerialsAddedRemoved
                    Dim serial = St_Serial_Number.ForSerialAndStockNo(locddx, sn.serial, stdetail.stockno)
                    serial.takeno = takeno
                    If stdetail.QtyDiff > 0 Then
                        serial.memo = $"Gain Take#{takeno}"
                    ElseIf stdetail.QtyDiff < 0 Then
                        serial.memo = $"Loss Take#{takeno}"
                        serial.is_lost = True
                    End If

                    locddx.Save(serial)
                Next

                ' Consignment lines still write the stock movement above but add nothing to the GL
                ' groups.
                If stock_det.is_consignment Then
                    'do not create GL entries for consignment entry
                Else
                    ' The adjustment account falls back from the take's own account, to the
                    ' group's stock adjustment account, to the config default. The stock account
                    ' falls back from the group to the config default. The same signed Amount
                    ' feeds both groups, and the two loops below post them on opposite sides:
                    ' Amount +100 debits stock 100 and credits adjustment 100.
                    negative_accList.Add(Utils.coalesce(adjustmentaccountno, stdetail.Stock.Group.accountno_stockadj, GLStockAdjust), stdetail.Amount, 0, 0)
                    posting_accList.Add(Utils.coalesce(stdetail.Stock.Group.accountno_stock, GLStock), stdetail.Amount, 0, 0)

                End If


            Next

            RaiseEvent ProcessProgress(99, "GL Entries")

            Dim gl As GL.Gldetail
            ' Accounts whose lines net to zero are skipped. A positive net is debited and a
            ' negative net is credited.
            For Each acc In posting_accList.costsList
                If acc.Amount = 0 Then Continue For

                gl = New Gldetail()
                gl.auditno = auditno
                gl.branchno = locddx.DefaultBranchNo
                If acc.Amount = 0 Then
                    gl.credit = 0
                    gl.debit = 0
                    gl.description = $"Stock Take {takeno}"
                ElseIf acc.Amount > 0 Then
                    gl.credit = 0
                    gl.debit = Math.Abs(acc.Amount)
                    gl.description = $"Stock Take Gain {takeno}"
                Else
                    gl.credit = Math.Abs(acc.Amount)
                    gl.debit = 0
                    gl.description = $"Stock Take Loss {takeno}"
                End If
                gl.docrefno = takeno
                gl.gldate = postdate
                gl.module_ = module_
                gl.accountno = acc.GlAccNo
                gl.editdate = editdate
                locddx.Save(gl)
            Next

            ' Mirrors the loop above with the sides reversed, so each account pair balances.
            For Each acc In negative_accList.costsList
                If acc.Amount = 0 Then Continue For

                gl = New Gldetail()
                gl.accountno = acc.GlAccNo
                gl.auditno = auditno
                gl.branchno = locddx.DefaultBranchNo
                If acc.Amount > 0 Then
                    gl.credit = Math.Abs(acc.Amount)
                    gl.debit = 0
                    gl.description = $"Stock Take Gain {takeno}"
                Else
                    gl.credit = 0
                    gl.debit = Math.Abs(acc.Amount)
                    gl.description = $"Stock Take Loss {takeno}"
                End If
                gl.docrefno = takeno
                gl.gldate = postdate
                gl.module_ = module_
                gl.editdate = editdate
                locddx.Save(gl)
            Next

            ' Called inside the transaction, so an exception here rolls back every posting through
            ' the catch.
            BValidation.AssertCheckAudit(locddx, auditno)

            ' The header receives the audit number, processed flag, post date and user, and is
            ' saved last in the same transaction.
            Me.auditno = auditno

            is_processed = True
            date_posted = editdate
            postedbyno = locddx.ActiveUserNo

            locddx.Save(Me)

            locddx.EndSave()

        Catch ex As Exception
            ' Resets the in-memory flag to match the rolled-back row before rethrowing.
            is_processed = False
            RaiseEvent ProcessProgress(0, "Reverting changes")
            locddx.RollbackTransaction()
            Throw
        End Try

        ' Runs only after the posting has committed, so a failure from here on leaves the take
        ' processed. An item with several lot lines appears once per line in ToProcessList.
        row_count = 0
        row_total = ToProcessList.Count
        mp = 0

        For Each stk In ToProcessList
            row_count += 1
            perc = row_count / row_total * 100
            RaiseEvent ProcessProgress(perc, $"Calc Stock Level: {row_count} of {row_total}")

            Dim passed As Boolean = False
            While passed = False
                Try
                    ' Each item is recalculated in its own save. On a deadlock the save is rolled
                    ' back and retried after waits of 0, 250, 500 ms and so on, capped at 2000 ms,
                    ' with no retry limit. mp resets after each success, and any other error is
                    ' wrapped in UnableToCalcStockLevels.
                    locddx.BeginSave(True, True)
                    stk._ddx = locddx
                    stk.UpdateStockLevels(locddx, False, warehouseno)


                    stk.avecopr = stk.Calculate_AverageCostPrice(locddx)

                    locddx.Save(stk)
                    locddx.EndSave(True)
                    passed = True
                    mp = 0
                Catch ex As DatabaseDeadlockException
                    locddx.RollbackTransaction()
                    passed = False
                    Dim sleeptime = Math.Min(mp * 250, 2000)
                    Threading.Thread.Sleep(sleeptime)
                    mp += 1
                Catch ex As Exception
                    locddx.RollbackTransaction()
                    Utils.PreserveStackTrace(ex)
                    Throw New UnableToCalcStockLevels(ex.Message, ex)
                End Try
            End While
        Next

        'update stockLotWarehouse table

        Try

            ' Only lines carrying a lot number update the lot warehouse level. They all share one
            ' save, and any error is rolled back and wrapped.
            locddx.BeginSave(True)
            For Each s In tmpDetailList
                If Not s.lotno Is Nothing Then
                    Stock_Lot_Warehouse_Level.UpdateLotWarehouseLevel(locddx, s.Stock, warehouseno.Value, s.lotno.Value)
                End If
            Next
            locddx.EndSave(True)
        Catch ex As Exception
            'revert
            locddx.RollbackTransaction()
            Utils.PreserveStackTrace(ex)
            Throw New UnableToCalcStockLevels(ex.Message, ex)
        End Try

        RaiseEvent ProcessProgress(100, "Done")


    End Sub

    ''' <summary>
    ''' Records loaded without a warehouse get the context default. This relies on _ddx being set
    ''' when the load completes.
    ''' </summary>
    Private Sub Stock_Take_AfterLoad() Handles MyBase.AfterLoad
        If warehouseno Is Nothing Then
            warehouseno = _ddx.DefaultWarehouseno
        End If
    End Sub


    ''' <summary>
    ''' Images are loaded before they are converted to the shared document-image list.
    ''' </summary>
    Public Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image) Implements IHasDocImage.getDocImages
        Me.Images.Load()
        Return DDimageSupport.getDocImagesHelper(Of Stock_Take_Image)(Me.Images)
    End Function

    ''' <summary>
    ''' Uses the context stored on this take, so Init or a load must have set _ddx first.
    ''' </summary>
    Public Sub saveDocImages(dimgs As ComponentModel.BindingList(Of Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Stock_Take_Image, Stock_Take)(_ddx, dimgs, Me.Images, Me)
    End Sub

    ''' <summary>
    ''' Creates a new image record that shares this take's context and is linked to this take and to
    ''' the given document image.
    ''' </summary>
    Public Function NewImage(img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim to_return As New Stock_Take_Image
        to_return._ddx = _ddx
        to_return.setDocimg(img)
        to_return.setTake(Me)
        Return to_return
    End Function

    ''' <summary>
    ''' Any error while loading images is swallowed and reported as False.
    ''' </summary>
    Public ReadOnly Property HasDocImage As Boolean
        Get
            Try
                Me.Images.Load()
                Return Me.Images.Count > 0
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The creator is loaded lazily, only when a creating user number exists.
    ''' </summary>
    Public ReadOnly Property CreatedByEmpCode As String
        Get
            If Me.createdbyno Is Nothing Then
                Return Nothing
            Else
                loadCreatedby()
                Return Me.Createdby.empcode
            End If
        End Get
    End Property

    Public ReadOnly Property PostedByEmpCode As String
        Get
            If Me.postedbyno Is Nothing Then
                Return Nothing
            Else
                loadPostedby()
                Return Me.Postedby.empcode
            End If
        End Get
    End Property

    Public ReadOnly Property WarehouseName As String
        Get
            If Me.warehouseno Is Nothing Then
                Return Nothing
            Else
                Me.loadWarehouse()
                Return Me.Warehouse.name
            End If
        End Get
    End Property

    'don`t take into account count count is counted etc,good enough
    Public Sub SetCountFromSectionedCount(ddx As MelreDorContext, cb As Action(Of String))
        ' Overwrites each line's counted with the sum of its section counts, so a line with no
        ' section rows gets 0. Each line is saved on its own, not inside one save. The callback
        ' receives text such as "50% 2 of 4".
        Me.Details.Load(ddx)
        Dim total = Me.Details.Count
        Dim current = 0

        For Each d In Me.Details
            current += 1
            cb($"{Utils.PercentageOfTotal(current, total):n0}% {current} of {total}")
            Dim cntfromSections = ddx.getSQLvalueDecimal("select sum(counted) from STOCK_TAKE_SECTIONDETAIL where TAKEDETAILNO = @takedetailno", New With {d.takedetailno}).GetValueOrDefault
            d.counted = cntfromSections
            ddx.Save(d)
        Next
    End Sub

    ''' <summary>
    ''' The variance properties are computed on every read, so these notifications make bound views
    ''' fetch them again.
    ''' </summary>
    Public Sub UpdateStats()
        PropertyHasChanged("VarianceQtyPercentage")
        PropertyHasChanged("VarianceValuePercentage")
    End Sub

    ''' <summary>
    ''' Returns 0 until Details is loaded. Otherwise it gives the net quantity difference as a
    ''' percentage of total onhand, rounded to 2 places: -5 against 100 on hand gives -5.00.
    ''' </summary>
    Public ReadOnly Property VarianceQtyPercentage As Decimal
        Get
            If Not Me.Details.isLoaded Then Return 0

            Dim soh As Decimal
            Dim qty_diff As Decimal
            For Each d In Me.Details
                soh += d.onhand
                qty_diff += d.QtyDiff
            Next
            Return Utils.SmartRound(Utils.PercentageOfTotal(qty_diff, soh), 2)
        End Get
    End Property

    ''' <summary>
    ''' The same ratio as VarianceQtyPercentage, but each line is weighted by its costprice, so
    ''' expensive items dominate.
    ''' </summary>
    Public ReadOnly Property VarianceValuePercentage As Decimal
        Get
            If Not Me.Details.isLoaded Then Return 0
            Dim soh_value As Decimal
            Dim qty_diff_value As Decimal
            For Each d In Me.Details
                soh_value += d.onhand * d.costprice
                qty_diff_value += d.QtyDiff * d.costprice
            Next
            Return Utils.SmartRound(Utils.PercentageOfTotal(qty_diff_value, soh_value), 2)
        End Get
    End Property

    Private _selected As Boolean

    ''' <summary>
    ''' The setter raises a change notification so bound views refresh.
    ''' </summary>
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            _selected = value
            PropertyHasChanged("Selected")
        End Set
    End Property

End Class

End Namespace
