' Extends the base job-card detail row with stock-aware behaviour: pricing, VAT, discounts, stock
' allocation, serial and labour child lists, recipe production runs and validation. Edits flow
' through PropertyModify and then the PropertyChanged handler, which converts between inclusive
' and exclusive prices, sizes the serial list, looks up discounts and sets column errors, before
' Calc refreshes the totals and the parent Job is told of the change. Lifecycle handlers tie
' persistence together: BeforeSave runs DoAllocate, AfterInsert and AfterSave save the Serials and
' Labour lists, and AfterDelete and ModifiedAfterSave push reservation levels back into the stock
' master. Init, InitFrom or InitFromCompleteCopy set the context, stock item and defaults that
' later calls read, so one of them runs before a new line is edited.
Imports System.ComponentModel
Imports AppCore.Utils
Imports melredor.Stock

Namespace Jobcard_

''' <summary>
''' Implements IStockRelatedDetail, so code written against that interface reads stockno, quantity
''' and isValid from this line, and IDetailObject, so a Jobcard can attach itself through setParent.
''' </summary>
Public Class Jobdetails
    Inherits DD.Jobcard_.Jobdetails
    Implements IDetailObject(Of Jobcard)
    Implements IStockRelatedDetail

    ''' <summary>
    ''' Overridden only to bind the base property to IStockRelatedDetail.stockno; get and set pass
    ''' straight through to the base value.
    ''' </summary>
    Public Overrides Property stockno As Integer? Implements IStockRelatedDetail.stockno
        Get
            Return MyBase.stockno
        End Get
        Set(value As Integer?)
            MyBase.stockno = value
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through as stockno, exposing the base quantity through the interface.
    ''' </summary>
    Public Overrides Property quantity As Decimal Implements IStockRelatedDetail.quantity
        Get
            Return MyBase.quantity
        End Get
        Set(value As Decimal)
            MyBase.quantity = value
        End Set
    End Property

    ''' <summary>
    ''' Serial rows keyed to this line by the jobcardetailno column. WithEvents lets
    ''' Serials_ListChanged mark the line changed; the PropertyChanged handler adds or trims rows to
    ''' match quantity, and AfterInsert and AfterSave persist them.
    ''' </summary>
    Public WithEvents Serials As New MelreDorDetailBindingList(Of Jobdetails, Jobcard_Serial)("jobcardetailno", Me, Nothing)
    ''' <summary>
    ''' Labour rows keyed the same way. Their AddingNew, ItemAddedOrRemoved and ItemChanged events
    ''' are handled below, and adding or removing a row resets quantity to the total hours booked.
    ''' </summary>
    Public WithEvents Labour As New MelreDorDetailBindingList(Of Jobdetails, Jobcard_Detail_Labour)("jobcardetailno", Me, Nothing)
    ''' <summary>
    ''' Holds this line itself: AfterLoad and Init each add Me, so it serves as a one-row list for
    ''' binding.
    ''' </summary>
    Public Property Extra As New BindingList(Of Jobdetails)
    Public Property _temp_rule_triggerno As Integer? = Nothing
    Public Property _temp_rule_triggerline_idx As Integer? = Nothing


#Region "Property Change"

    ''' <summary>
    ''' After deletion the stock master's reserved and demand figures are recomputed so they no
    ''' longer count this line.
    ''' </summary>
    Private Sub Jobdetails_AfterDelete() Handles Me.AfterDelete
        UpdateReservedAndStockLevels()
    End Sub

    Private Sub Jobdetails_ModifiedAfterSave() Handles Me.ModifiedAfterSave
        UpdateReservedAndStockLevels()
    End Sub


    ''' <summary>
    ''' Recomputes stock reservations in its own transaction, on a fresh context derived from this
    ''' line's context. On a DatabaseDeadlockException the transaction is rolled back and the whole
    ''' save is retried on a new context; any other exception rolls back and is rethrown. Lines
    ''' without a stock item do nothing.
    ''' </summary>
    Public Sub UpdateReservedAndStockLevels()

        If Not Me.stockno Is Nothing Then

            ' Ensures Stock is loaded before OnJobcardSave and the save read it.
            loadStock(False, False)

            Dim alldone As Boolean = False
            While Not alldone
                ' Created inside the loop so each retry runs on its own context rather than the
                ' one that was just rolled back.
                Dim ddx As MelreDorContext = Main.newMelreDorContext(Me._ddx)
                Try
                    ddx.BeginSave(False, True, Nothing, Nothing)

                    ' Sets the confirmed_demand (and reserved stock) levels
                    Me.Stock.OnJobcardSave(ddx, AppCore.Utils.Coalesce(Of Integer)(sending_warehouseno, Me.Job.sending_warehouseno))
                    ' Persists the stock master that OnJobcardSave updated; it was given the
                    ' line's warehouse or, when that is Nothing, the job's sending warehouse.
                    ddx.Save(Me.Stock)

                    ddx.EndSave(False)
                    ' Reached only when EndSave succeeds, which ends the retry loop.
                    alldone = True
                Catch ex As DatabaseDeadlockException
                    ddx.RollbackTransaction()
                Catch ex As Exception
                    ddx.RollbackTransaction()
                    Throw
                End Try
            End While

        End If
    End Sub
#End Region


    ''' <summary>
    ''' Runs after the row is inserted so the child rows are saved on the same context as the parent
    ''' line.
    ''' </summary>
    Private Sub Jobdetails_AfterInsert() Handles Me.AfterInsert
        ' Save Serials
        Me.Serials.Save(_ddx)


        ' Save labour
        Me.Labour.Save(_ddx)
    End Sub


    ''' <summary>
    ''' A line counts as fillable when it is a group heading, its stock item is a service, NSI,
    ''' discount or trade-in item, or the allocated quantity covers the full quantity. Example:
    ''' quantity 5 with 3 allocated returns False; with 5 allocated it returns True.
    ''' </summary>
    Public Function _CanBeFilled() As Boolean
        If Me.is_grouper Then
            Return True
        End If

        ' Don't check "fillable" quantities for service items, they are assumed to come from outside stock
        Me.loadStock(False, False)
        If Me.Stock.serviceitem Then
            Return True
        End If

        If Me.Stock.nsiitem Then
            Return True
        End If

        If Me.Stock.is_discount Then
            Return True
        End If

        If Me.Stock.is_trade_in Then
            Return True
        End If

        If Me.quantity_allocated >= Me.quantity Then
            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' Property wrapper so bindings and grids can read the result of _CanBeFilled.
    ''' </summary>
    Public ReadOnly Property CanBeFilled As Boolean
        Get
            Return _CanBeFilled()
        End Get
    End Property


    ''' <summary>
    ''' Sets quantity_allocated from what the line's warehouse can spare when the
    ''' jobcard.reserve_stock setting is on; otherwise, and for cancelled jobs, the allocation is
    ''' zero. It runs after load and before every save, so the allocation follows current stock
    ''' levels.
    ''' </summary>
    Public Sub DoAllocate()
        If Me.stockno Is Nothing Then
            Return
        End If

        If _ddx.Config.getConfigBool("jobcard.reserve_stock", True) Then
            Dim available As Decimal


            loadStock(False, False)
            ' The current quantity already allocated needs to be added (it may change between no or little and all) to the available calc
            Dim CurrentAllocated As Decimal = 0D
            ' Only the value last read from the database is added back; an allocation changed in
            ' memory but not yet saved is ignored, and a missing key leaves it at 0.
            If Me._fromDB IsNot Nothing AndAlso Me._fromDB.ContainsKey("quantity_allocated") Then
                CurrentAllocated = CDec(Me._fromDB("quantity_allocated"))
            End If

            ' Warehouse levels are loaded before the level for this line's sending warehouse is
            ' read.
            Me.Stock.Warehouse_Levels.Load(_ddx, True)
            Dim slvl As Stock_Warehouse_Level = Me.Stock.getWarehouseLevel(sending_warehouseno)


            ' Add current allocated qty to available qty
            available = slvl.quantity_available + CurrentAllocated


            ' Clamps the allocation into 0..quantity. Example: quantity 10, quantity_available 4
            ' and a stored allocation of 3 give available 7, so 7 is allocated; available 12 gives
            ' 10; available -2 gives 0.
            If available <= 0 Then
                quantity_allocated = 0
            ElseIf available >= quantity Then
                quantity_allocated = quantity
            Else
                quantity_allocated = Math.Min(quantity, available)
            End If


            ' If we're allocated a cancelled job, release the allocations
            If isloadedJob() Then
                ' Checked after the clamp, so a cancelled job ends with no allocation whatever
                ' stock exists.
                If Job.cancelled Then
                    quantity_allocated = 0
                End If
            End If

        Else
            ' Job does not reserve stock
            quantity_allocated = 0
        End If
    End Sub


    ''' <summary>
    ''' Allocation is recomputed before each save so the stored quantity_allocated reflects stock at
    ''' save time.
    ''' </summary>
    Private Sub Jobdetails_BeforeSave() Handles Me.BeforeSave
        DoAllocate()
    End Sub


#Region " Init "
    ''' <summary>
    ''' Prepares a loaded line: loads the serial and labour children and the job. For jobs not yet
    ''' completed it then adds a labour row to labour items that have none, defaults the warehouse
    ''' to the context's default and recomputes the allocation. Completed jobs return before these
    ''' steps, so their lines keep their stored values.
    ''' </summary>
    Private Sub _AfterLoad() Handles Me.AfterLoad
        Extra.Add(Me)

        ' Load Serials
        Me.Serials.Load(Nothing, False)

        ' Load Labour
        Me.Labour.Load(Nothing, False)

        ' Load Job for future use
        loadJob(False, False)

        If Job.completed Then
            Return
        End If

        ' If active job and not completed then go ahead
        If Not Me.stockno Is Nothing Then

            '  Check for Labour
            loadStock(False, False)
            ' The labour row created here is booked to the current user, so opening such a line
            ' records that user on it.
            If Me.Stock.is_labour And Me.Labour.Count = 0 Then
                Dim lbr As Jobcard_Detail_Labour = Me.Labour.AddNew
                lbr.Init(_ddx)
                lbr.employeeno = _ddx.ActiveUser.empno
            End If

        End If


        ' Default warehouse
        If sending_warehouseno Is Nothing Then
            ' Applied only when the line has no warehouse, so a saved warehouse is kept.
            sending_warehouseno = _ddx.DefaultWarehouseno
        End If


        DoAllocate()

    End Sub


    ''' <summary>
    ''' Mirrors AfterInsert so child rows are persisted on updates as well as on inserts.
    ''' </summary>
    Private Sub _AfterSave() Handles Me.AfterSave

        ' Save Serials
        Me.Serials.Save(_ddx)

        ' Save labour
        Me.Labour.Save(_ddx)

    End Sub


    ''' <summary>
    ''' Loads the stock master by number and delegates to the Stmaster overload.
    ''' </summary>
    Public Overloads Sub Init(ByVal ddx As MelreDorContext, ByVal stockno As Integer)
        Dim stockitem As Stock.Stmaster

        stockitem = ddx.Load(Of Stock.Stmaster)(stockno)

        Init(ddx, stockitem)
    End Sub

    ''' <summary>
    ''' Sets up a new line for a stock item and throws InvalidBizException carrying the item's error
    ''' when the item is invalid. Order matters: the context is stored first because later steps
    ''' read _ddx; setStock precedes ResetVAT and Reset because both read Stock; quantity and unit
    ''' are set before Reset so the pricing it runs uses them. ResetVAT and Reset also read Job, so
    ''' the line needs its job before Init.
    ''' </summary>
    Public Overloads Sub Init(ByVal ddx As MelreDorContext, ByVal stockitem As Stock.Stmaster)
        If Not stockitem.isValid() Then
            Throw New InvalidBizException("Stock Item Invalid" &
                                          vbCrLf &
                                          stockitem._error)
        End If

        Me._ddx = ddx

        ' New blank Serials Collection
        Me.Serials.NewMaster()
        Me.Labour.NewMaster()

        ' Set initial values
        Me.setStock(stockitem)

        ' Auto fill VatType
        Me.ResetVAT()

        Me.quantity = 1
        Me.stock_unitno = stockitem.UnitDefaultNo

        ' auto fill Description
        Me.Reset()

        ' Add a labour line as well
        If stockitem.is_labour Then
            ' Booked to ddx.ActiveUserNo here, whereas AfterLoad uses ActiveUser.empno.
            Dim lbr As Jobcard_Detail_Labour = Me.Labour.AddNew
            lbr.Init(_ddx)
            lbr.employeeno = ddx.ActiveUserNo
        End If

        ' Add to extra collection
        Me.Extra.Add(Me)

        ' Set who this line was added by
        Me.added_by_empno = ddx.ActiveUserNo
    End Sub

    ''' <summary>
    ''' Copies another line onto this one. Group lines copy only heading text and the grouper flag.
    ''' Stock lines go through Init first, so defaults are applied and then overwritten by the
    ''' source's quantity, VAT, price, discount and descriptions. Cost is copied only for NSI items;
    ''' other items keep the cost Init computed. The source's inv_rule_actionno is carried over in
    ''' both cases.
    ''' </summary>
    Public Sub InitFrom(ByVal ddx As MelreDorContext, ByVal qd As Jobcard_.Jobdetails)
        If qd.is_grouper Then
            ' This is a group line
            Me.description = qd.description
            Me.group_heading = qd.group_heading
            Me.is_grouper = qd.is_grouper

        Else
            ' This is a real line
            Me.Init(ddx, qd.stockno)
            ' Assigned after Init because Init sets quantity to 1 and reprices; each assignment
            ' here replaces the default with the source's value.
            Me.quantity = qd.quantity
            Me.vatno = qd.vatno
            Me.unitprice_exc = qd.unitprice_exc
            ' Set after quantity, so the source's discount replaces any volume discount that the
            ' quantity change looked up.
            Me.discount_perc = qd.discount_perc
            Me.description = qd.description
            Me.description_long = qd.description_long

            If Me.Stock.nsiitem Then
                ' NSI has cost price on the detail line. Hence copy the detail line cost to master
                ' It needs to be on the master for later use in ledgers etc
                Me.costprice = qd.costprice
            End If
        End If

        ' Set who this line was added by
        Me.added_by_empno = ddx.ActiveUserNo

        ' pass pending return indicator to re-add new line
        inv_rule_actionno = qd.inv_rule_actionno


    End Sub

    ''' <summary>
    ''' Same as InitFrom, but it also copies the return flag and the warehouse and duplicates the
    ''' labour rows; it does not carry inv_rule_actionno.
    ''' </summary>
    Public Sub InitFromCompleteCopy(ByVal ddx As MelreDorContext, ByVal qd As Jobcard_.Jobdetails)

        If qd.is_grouper Then
            ' This is a group line
            Me.description = qd.description
            Me.group_heading = qd.group_heading
            Me.is_grouper = qd.is_grouper

        Else
            ' This is a real line
            Me.Init(ddx, qd.stockno)
            Me.is_return = qd.is_return
            Me.quantity = qd.quantity
            Me.vatno = qd.vatno
            Me.unitprice_exc = qd.unitprice_exc
            Me.discount_perc = qd.discount_perc
            Me.description = qd.description
            Me.description_long = qd.description_long
            ' Overrides the warehouse that Reset chose during Init.
            Me.sending_warehouseno = qd.sending_warehouseno

            If Me.Stock.nsiitem Then
                ' NSI has cost price on the detail line. Hence copy the detail line cost to master
                ' It needs to be on the master for later use in ledgers etc
                Me.costprice = qd.costprice
            End If

            ' Copy Labour
            qd.Labour.Load(ddx, False)

            ' Init adds a labour row for labour items; the list is cleared so only copies of the
            ' source's rows remain.
            If Me.Labour.Count > 0 Then Me.Labour.Clear()
            ' Each copy is a new row from AddNew, re-initialised on ddx, given the source row's
            ' employee, hours, minutes and note, and linked to this line.
            For Each lbr As Jobcard_Detail_Labour In qd.Labour
                Dim nlbr As Jobcard_Detail_Labour = Me.Labour.AddNew
                nlbr.Init(ddx)
                nlbr.employeeno = lbr.employeeno
                nlbr.hours_authorized = lbr.hours_authorized
                nlbr.minutes_booked = lbr.minutes_booked
                nlbr.minutes_overtime = lbr.minutes_overtime
                nlbr.minutes_worked = lbr.minutes_worked
                nlbr.nota = lbr.nota
                nlbr.setJobcardetail(Me)

            Next

        End If

        ' Set who this line was added by
        Me.added_by_empno = ddx.ActiveUserNo

    End Sub

#End Region

    ''' <summary>
    ''' Zero when there is no stock item; otherwise the on-hand quantity in the line's sending
    ''' warehouse. Reset reads it to decide on the regional warehouse fallback.
    ''' </summary>
    Public ReadOnly Property StockOnHand As Decimal
        Get
            If Me.stockno Is Nothing Then
                Return 0
            Else
                Me.loadStock(False, False)
                Return Me.Stock.QuantityOnHandWarehouse(Me.sending_warehouseno)
            End If
        End Get
    End Property


    ''' <summary>
    ''' Nothing for lines without a stock item, such as group lines.
    ''' </summary>
    Public ReadOnly Property StCode As String
        Get
            If Me.stockno Is Nothing Then
                Return Nothing
            Else
                Me.loadStock(False, False)
                Return Me.Stock.stcode
            End If
        End Get
    End Property


    ''' <summary>
    ''' Exclusive line total minus the cost of the quantity, with the cost rounded to 2 places. For
    ''' negative totals the cost is added instead. Example: cost 10, quantity 3, total 45 gives 15;
    ''' total -45 gives -15.
    ''' </summary>
    Public ReadOnly Property Profit As Decimal
        Get
            Dim cp As Decimal
            Dim pft As Decimal

            cp = SmartRound(Me.costprice * Me.quantity, 2)

            If Me.linetotal_exc >= 0 Then
                pft = Me.linetotal_exc - cp
            Else
                pft = Me.linetotal_exc + cp
            End If
            Return pft
        End Get
    End Property


    ''' <summary>
    ''' The getter gives the markup percent on cost, using the absolute line total and rounding to 2
    ''' places, and returns 100 when that cost is zero. Example: cost 10 × quantity 3 = 30 and total
    ''' 45 give (45 - 30) / 30 × 100 = 50. The setter prices one unit from the unit cost, ignoring
    ''' quantity and discount: markup 50 on cost 10 sets unitprice_exc to 15.
    ''' </summary>
    Public Property Markup As Decimal
        Get
            Dim cp As Decimal
            Dim pft As Decimal
            Dim mrkup As Decimal

            cp = SmartRound(Me.costprice * Me.quantity, 2)

            pft = Math.Abs(Me.linetotal_exc) - cp

            If cp = 0 Then
                Return 100
            Else
                mrkup = SmartRound(pft / cp * 100, 2)
            End If

            Return mrkup
        End Get

        Set(ByVal value As Decimal)
            Dim bf As Decimal = Me.costprice
            Dim af As Decimal = (bf * (value + 100)) / 100

            af = SmartRound(af, 2)

            Me.unitprice_exc = af

        End Set

    End Property


    ''' <summary>
    ''' Returns 100 when the unit cost is zero, else converts Markup with Utils.MarkupToMargin. The
    ''' setter converts back and goes through the Markup setter, so setting a margin also sets
    ''' unitprice_exc.
    ''' </summary>
    Public Property Margin As Decimal
        Get
            If Me.costprice = 0 Then
                Return 100
            Else
                Return Utils.MarkupToMargin(Markup)
            End If
        End Get

        Set(ByVal value As Decimal)
            Markup = Utils.MarginToMarkup(value)

        End Set
    End Property


    Public ReadOnly Property AddedByEmpCode As String
        Get
            ' Any exception while reading the employee yields Nothing instead of propagating, so
            ' displays show a blank code.
            Try
                If Me.added_by_empno IsNot Nothing Then
                    Return Me.Added_By_Emp.empcode
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property


    ' Used in popup screen
    Public ReadOnly Property ExtraDetail As BindingList(Of Jobdetails)
        Get
            ' Builds a new one-item list on every read, unlike Extra, which is a stored list.
            Dim ex As New BindingList(Of Jobdetails)
            ex.Add(Me)
            Return ex
        End Get
    End Property


    ''' <summary>
    ''' Takes the line totals and VAT from InvoiceServices_Detail.ForLine. Property change events
    ''' are suspended while writing them, because the PropertyChanged handler ends by calling Calc
    ''' and would otherwise run again for each of these fields.
    ''' </summary>
    Public Sub Calc()

        ' Calculate Me
        Dim calctemp As InvoiceServices_Detail

        calctemp = InvoiceServices_Detail.ForLine(Me)

        Me.SuspendPropertyChangeEvent()
        Me.linetotal_exc = calctemp.linetotal_exc
        Me.linetotal_inc = calctemp.linetotal_inc
        Me.vatamount = calctemp.VatAmount
        Me.ResumePropertyChangeEvent()

    End Sub


    ''' <summary>
    ''' Forces both unit prices to their absolute value on stock lines, so a typed -15 is stored as
    ''' 15; lines without a stock item keep the value as given, and other properties pass through
    ''' unchanged.
    ''' </summary>
    Protected Overloads Overrides Function PropertyModify(ByVal propName As String, ByRef value As Object) As Object

        If (propName = "unitprice_exc" Or propName = "unitprice_inc") Then
            If Me.stockno Is Nothing Then Return value

            Dim nvalue As Decimal = CDec(value)
            value = Math.Abs(nvalue)
        End If


        Return value
    End Function


    ''' <summary>
    ''' Central reaction to edits. Group lines only copy description into group_heading. For stock
    ''' lines it handles, in order: unit changes, conversion between inclusive and exclusive prices,
    ''' the serial count, the volume discount, quantity and discount checks, and trade-in toggles.
    ''' It then recomputes the totals and notifies the job.
    ''' </summary>
    Private Sub Jobdetails_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged

        If Me.is_grouper Then
            ' This is a group line
            If e.PropertyName = "description" Then
                Me.group_heading = Me.description
                Return
            End If
            Return
        End If


        ' Choosing a unit of another stock item switches the line to that item, resets quantity to
        ' 1 and resets the line; choosing another unit of the same item only reprices.
        If (e.PropertyName = "stock_unitno") Then
            loadStock_Unit(False, False)

            If Me.stockno Is Nothing OrElse Me.stockno <> Me.Stock_Unit.stockno Then
                Me.stockno = Me.Stock_Unit.stockno
                Me.quantity = 1

                Me.Reset()
            Else
                ResetPrice()
            End If
        End If

        ' Everything below needs a stock item.
        If Me.stockno Is Nothing Then Return

        Me.loadStock(False, False)


        ' Recalc the quantity fields
        If Not Me.vatno Is Nothing Then
            Me.loadVat(False, False)
            If e.PropertyName = "unitprice_inc" Then
                ' Events are suspended so that setting the exclusive price does not fire this
                ' handler and convert back into the inclusive price the user just typed.
                Me.SuspendPropertyChangeEvent()

                Me.unitprice_exc = SmartRoundPreferRoundNumber(Vat.ExclusiveFromInclusive(Me.unitprice_inc, False, 3), 6)


                Me.ResumePropertyChangeEvent()
                If Me.is_tradein Then
                    ' Trade in items have the same price for sell price and cost price
                    Me.costprice = Me.unitprice_exc
                End If
            ElseIf e.PropertyName = "unitprice_exc" Or e.PropertyName = "vatno" Then
                ' Same suspension in the other direction: the derived inclusive price must not
                ' trigger a recalculation of the exclusive one.
                Me.SuspendPropertyChangeEvent()

                Me.unitprice_inc = SmartRoundPreferRoundNumber(Vat.InclusiveFromExclusive(Me.unitprice_exc, False, 3), 6)


                Me.ResumePropertyChangeEvent()
                If Me.is_tradein Then
                    ' Trade in items have the same price for sell price and cost price
                    Me.costprice = Me.unitprice_exc
                End If
            End If
        End If


        ' Automatically create serials
        If e.PropertyName = "quantity" And Me.Stock.serialno Then
            ' Serial rows follow the absolute quantity: going from 1 to 3 adds two blank serials
            ' and -2 keeps two. Tracing 2.5: the add loop grows the list to 3 (the first count not
            ' below 2.5), then the trim loop removes one, leaving 2.
            Me.Serials.Load(Nothing, False)

            ' Add any missing serials
            Do While Me.Serials.Count < Math.Abs(Me.quantity)
                Dim jcdSer As Jobcard_Serial = Me.Serials.AddNew
                jcdSer.Init(_ddx)
                jcdSer.setJobcardetail(Me)
            Loop

            ' Trim off extras
            Do While Me.Serials.Count > Math.Abs(Me.quantity)
                If Me.Serials.Count > 0 Then
                    ' Removes from the end, so serials entered earlier are kept.
                    Me.Serials.RemoveAt(Me.Serials.Count - 1)
                End If
            Loop


        End If

        If e.PropertyName = "quantity" Then
            ' Check for Discount Autofill
            Me.loadStock(False, False)
            ' The volume discount is looked up only when unit, job and a volume-discount scheme on
            ' the item are all present; the result replaces any discount typed earlier.
            If Not Me.stock_unitno Is Nothing Then
                If Not Me.jobno Is Nothing Then
                    If Me.Stock.voldiscountno IsNot Nothing Then
                        Me.loadStock_Unit(False, False)
                        Me.discount_perc = Me.Stock.getLineDiscount(Me.Stock_Unit, Me.quantity, Me.Job.Cust, Me.Job.Branch)
                    End If
                End If
            End If
        End If


        If e.PropertyName = "quantity" Then
            ' Check quantity >0
            If Me.quantity <= 0 Then
                ' Only sets a column error; the blocking check is in isValid, and a later positive
                ' quantity clears this message.
                Me.SetColumnError("quantity", "Quantity can't be zero or below")
            Else
                Me.SetColumnError("quantity", "")
            End If
        End If
        If e.PropertyName = "discount_perc" Then
            ' Check discount not above max allowed
            If Me.discount_perc > Me.Stock.Group.maximum_line_discount Then
                Me.SetColumnError("discount_perc", "Discount larger than maximum allowed by group")
            End If
        End If

        If e.PropertyName = "is_tradein" Then

            ' Toggling trade-in recomputes VAT first, since VatNoForSale takes the trade-in flag;
            ' trade-ins then set cost to the selling price, and other lines get fresh prices.
            Me.ResetVAT()
            If Me.is_tradein Then
                ' Trade in items have the same price for sell price and cost price
                Me.costprice = Me.unitprice_exc
            Else
                Me.ResetPrice()
            End If

        End If


        ' Totals are recomputed after every change to a stock line, including changes that only
        ' set errors.
        Me.Calc()

        ' Update Header Changes to job
        If Not Me.jobno Is Nothing Then
            ' Exceptions from the job's header update are swallowed so they do not stop the line
            ' edit.
            Try
                Me.Job.DetailChanged(e.PropertyName)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Cost comes from the pricing cost when quote.costprice.method is PRICING, otherwise from the
    ''' valuation cost.
    ''' </summary>
    Private Sub ResetCostprice()
        If _ddx.Config.getConfigStr("quote.costprice.method", True) = "PRICING" Then
            Me.costprice = Me.Stock.CostForPrice(Nothing, True)
        Else
            Me.costprice = Me.Stock.CostForValue()
        End If
    End Sub


    ''' <summary>
    ''' Fills cost, selling price and discount from the stock item for a quantity of 1. Internal
    ''' jobs (jobcardtype "I") sell at cost by putting the cost into unitprice_inc, from which the
    ''' PropertyChanged handler derives unitprice_exc.
    ''' </summary>
    Public Sub ResetPrice()

        If Me.is_grouper Then
            ' This is a group line
            Return
        End If

        With Me.Stock

            ' Auto fill Costprice
            ResetCostprice()

            If Me.Job.jobcardtype = "I" Then
                'Auto fill SellingPrice
                Me.unitprice_inc = Me.costprice

            Else
                ' Auto fill SellingPrice
                If Stock_Unit_Price.UseInclusive(Me.Stock_Unit, Me.Job.Taxsystem, Me.Job.Cust, Me.vatno) Then
                    ' Only one of the two prices comes from the price list; the handler derives
                    ' the other through VAT, so the side chosen by UseInclusive is the one kept
                    ' exact.
                    Me.unitprice_inc = .getPrice_Inc(Me.Stock_Unit, Me.Job.Cust, Me.Job.Branch, 1D, 1D)
                Else
                    Me.unitprice_exc = .getPrice_Exc(Me.Stock_Unit, Me.Job.Cust, Me.Job.Branch, 1D, 1D)

                End If

            End If

            ' Auto fill Disc%

            Me.discount_perc = .getLineDiscount(Me.Stock_Unit, 1, Me.Job.Cust, Me.Job.Branch)

        End With
    End Sub


    ''' <summary>
    ''' Reapplies every stock-derived default: description, discount, VAT, warehouse and prices.
    ''' Warehouse priority is the job's warehouse, then the item's default, then, when the
    ''' regional-warehouse setting is on and stock on hand there is zero or less, the branch's
    ''' regional warehouse. ResetPrice runs last so the prices follow the chosen VAT type and
    ''' warehouse.
    ''' </summary>
    Public Sub Reset()
        If Me.is_grouper Then
            ' This is a group line
            Return
        End If


        ' Auto fill Description
        loadStock(False, False)

        With Me.Stock
            loadStock_Unit(False, False)

            If Not .isValid() Then
                ' An invalid stock item stops the reset before any field is changed.
                Throw New InvalidBizException("Stock Item Invalid" &
                                              vbCrLf &
                                              ._error)
            End If

            Me.description = .description1

            Me.Stock.loadGroup(False, False)

            ' Auto fill Disc%
            Me.discount_perc = 0
            ' Discount starts at zero unless the group applies its maximum line discount
            ' automatically.
            If Me.Stock.Group.automaxdiscount Then
                Me.discount_perc = Me.Stock.Group.maximum_line_discount
            End If


            ' Auto fill VatType
            ResetVAT()


            ' Set Warehouse to Job default
            Me.sending_warehouseno = Job.sending_warehouseno

            ' Auto fill Warehouseno from stock item
            If Not .default_warehouseno Is Nothing Then
                Me.sending_warehouseno = .default_warehouseno
            End If


            ' Auto fill Warehouseno to customers regional warehouse if none in current
            If _ddx.Config.getConfigBool("jobcard.stock.use_regionalwarehouse_ifnolocalstock", True) AndAlso Me.StockOnHand <= 0 Then
                ' StockOnHand is read for the warehouse chosen just above, so the regional
                ' fallback applies only when that warehouse has no positive stock.
                If Me.Job.branchno IsNot Nothing Then
                    If Me.Job.Branch.regional_warehouseno IsNot Nothing Then
                        Me.sending_warehouseno = Me.Job.Branch.regional_warehouseno
                    End If
                End If
            End If


            ResetPrice()

        End With
    End Sub


    ''' <summary>
    ''' Internal jobs use the tax system's not-applicable VAT type; other jobs ask the stock item
    ''' for its sale VAT given the tax system, customer and trade-in flag.
    ''' </summary>
    Private Sub ResetVAT()
        If Me.Job.jobcardtype = "I" Then
            Me.vatno = Me.Job.Taxsystem.NotApplicable().vatno
        Else
            ' Auto fill VatType
            Me.vatno = Me.Stock.VatNoForSale(Me.Job.Taxsystem, Me.Job.Cust, False, Me.is_tradein)
        End If

    End Sub

    ''' <summary>
    ''' Sums quantity × unit_quantity over every line of the job with the same stock item, this one
    ''' included, giving the demand in base units. Example: 2 boxes of 12 plus 5 singles gives 29.
    ''' Nothing when the line has no job.
    ''' </summary>
    Public ReadOnly Property StockQuantityTotal As Decimal?
        Get
            Dim tot As Decimal

            If Me.jobno Is Nothing Then Return Nothing

            For Each ln As Jobdetails In Me.Job.Details
                If ln.stockno IsNot Nothing AndAlso ln.stockno = Me.stockno Then
                    ln.loadStock_Unit(False, False)
                    tot += ln.quantity * ln.Stock_Unit.unit_quantity
                End If
            Next

            Return tot
        End Get
    End Property

    ''' <summary>
    ''' Available quantity in this line's warehouse plus the saved allocations of every line on the
    ''' job for the same item, in base units, so the job's own reservations are not counted against
    ''' it. Unless negative stock is allowed, the result is capped at on-hand. Example: available 4,
    ''' saved allocations 6 and on hand 8 give min(8, 10) = 8.
    ''' </summary>
    Public Function StockAvail() As Decimal
        Dim tot As Decimal

        If Me.jobno Is Nothing Then

            Return Me.Stock.QuantityAvailableWarehouse(Me.sending_warehouseno)

        End If

        'We need to check that the quantity on hand is less than the quantity requested until it has been picked.
        tot = Me.Stock.QuantityAvailableWarehouse(Me.sending_warehouseno)

        For Each ln As Jobdetails In Me.Job.Details
            If ln.stockno IsNot Nothing AndAlso ln.stockno = Me.stockno Then
                ' Lines without database values add nothing, so only allocations read from the
                ' database count.
                If ln._fromDB IsNot Nothing Then
                    ln.loadStock_Unit(False, False)
                    tot += ln.quantity_allocated * ln.Stock_Unit.unit_quantity
                End If
            End If
        Next

        If _ddx.Config.Stock_Allow_Negative Then
            Return tot
        Else
            Return Math.Min(Me.Stock.QuantityOnHandWarehouse(Me.sending_warehouseno), tot)
        End If


    End Function

    ''' <summary>
    ''' Runs its checks in order and stops at the first failure, recording it in _error and/or a
    ''' column error; group lines pass. The order decides which message the user sees. The checks
    ''' read Stock, Stock_Unit, Job and Vat, which are loaded along the way.
    ''' </summary>
    Public Function isValid() As Boolean Implements IStockRelatedDetail.isValid
        Dim seenSerials As New HashSet(Of String)
        Dim prodrun As St_Bom_Production_Run

        ClearErrors()

        If Me.is_grouper Then
            ' This is a group line
            Return True
        End If


        ' Check stock item OK
        loadStock(False, False)
        loadStock_Unit(False, False)

        If Not Me.Stock.isValidExtended() Then
            _error = Me.Stock.Error
            SetColumnError("stockno", _error)
            Return False
        End If


        ' Check line can be sold
        If Not Me.Stock.isactive Then
            SetColumnError("stockno", "Item Not Active")
            Return False
        End If

        'Check quantity not zero. A service item can have zero quantity.
        If Me.Stock.serviceitem Or Me.Stock.is_labour Then
            ' Service and labour items may have quantity 0; every other item needs a positive
            ' quantity.
            If Me.quantity < 0 Then
                _error = "Quantity below Zero(0)"
                SetColumnError("quantity", _error)
                Return False
            End If
        Else
            If Me.quantity <= 0 Then
                _error = "Quantity equals or below Zero(0)"
                SetColumnError("quantity", _error)
                Return False
            End If
        End If

        'Check that the selling price and cost price is not negative and that we are not buying the product
        If Me.unitprice_exc < 0 Then
            SetColumnError("unitprice_exc", "Price can't be negative")
            Return False
        End If


        If Me.unitprice_inc < 0 Then
            SetColumnError("unitprice_inc", "Price can't be negative")
            Return False
        End If


        ' Stock sufficiency is checked only when the item tracks levels, the line is not a return
        ' and the job does not allow negative stock; trade-ins with non-negative quantity skip it.
        If Me.Stock.ShouldCheckStockLevels() And Not Me.is_return And Not Job.__AllowNegativeStock Then
            ' Check enough stock to cover the complete quantity requested
            ' NB Allowing for Back Ordering

            ' Can only create Pending Return from Invoice
            ' Can't create a Pending Return on an existing Pending invoice

            If (Me.Stock.is_trade_in Or Me.is_tradein) And Me.quantity >= 0 Then
                '  OK

            Else
                If Me.Stock.recipeitem Then
                    ' For a recipe item, the quantity to manufacture must be backed by a BOM and
                    ' covered by what the production run can make.
                    If Me.RecipeQuantityToManufacture > 0 Then

                        If Not Me.Stock.bom Then
                            _error = "BOM not defined for recipe item"
                            SetColumnError("", _error)
                            Return False
                        End If

                        prodrun = Me.RecipeProdRun

                        If Not prodrun.IsValid() Then
                            _error = prodrun.Error
                            SetColumnError("quantity", _error)
                            Return False
                        End If

                        If prodrun.QuantityCanBeMade < Me.RecipeQuantityToManufacture Then
                            _error = "Not enough ingredients available"
                            SetColumnError("quantity", _error)
                            Return False
                        End If
                    End If

                    ' For recipe items only the part not manufactured must come from stock, and
                    ' only when some stock is available. Example: total demand 10, manufacture 6
                    ' and StockAvail 3 fail because 3 < 4.
                    If Me.StockAvail > 0 Then
                        If Me.StockAvail < Me.StockQuantityTotal - Me.RecipeQuantityToManufacture Then
                            _error = Main.TR("Not enough stock available", Nothing)
                            SetColumnError("quantity", _error)
                            Return False
                        End If
                    End If

                Else
                    ' Compares against the whole job's demand for this item, not only this line.
                    ' Example: two lines of 3 each against StockAvail 5 give a total of 6 and
                    ' fail.
                    If Me.StockAvail < Me.StockQuantityTotal Then
                        _error = Main.TR("Not enough stock available", Nothing)
                        SetColumnError("quantity", _error)
                        Return False
                    End If
                End If

            End If

        Else
            If Me.Stock.recipeitem Then
                ' Reading RecipeProdRun here builds and caches the run for recipe items even when
                ' stock levels are not checked.
                prodrun = Me.RecipeProdRun
            End If

        End If

        If Me.Stock.is_discount AndAlso Me.discount_perc <> 0 Then
            SetColumnError("discount_perc", "Discount invalid on Discount Item")
            Return False
        End If

        If Me.is_return AndAlso (Me.Stock.is_trade_in Or Me.is_tradein) Then
            SetColumnError("", Main.TR("Can not return trade in item", Nothing))
            Return False
        End If


        ' Trade-ins are limited to ordinary stock items: discount, service, NSI and
        ' bill-of-material items are rejected.
        If Me.is_tradein Then
            If Me.Stock.is_discount Then
                SetColumnError("", Main.TR("Can not trade in Discount item", Nothing))
                Return False
            End If
            If Me.Stock.serviceitem Then
                SetColumnError("", Main.TR("Can not trade in Service item", Nothing))
                Return False
            End If
            If Me.Stock.nsiitem Then
                SetColumnError("", Main.TR("Can not trade in Non-Stock item", Nothing))
                Return False
            End If
            If Me.Stock.bom Then
                SetColumnError("", Main.TR("Can not trade in Bill-of-Material item", Nothing))
                Return False
            End If

        End If
        If Me.Stock.recipeitem Then
            If Me.RecipeQuantityToManufacture > 0 Then
                prodrun = Me.RecipeProdRun

                If Not prodrun.IsValid() Then
                    _error = Main.TR("Recipe item - ", Nothing) & prodrun.Error
                    SetColumnError("", _error)
                    Return False
                End If
            End If
        End If


        ' Check serial numbers filled in correctly
        For Each ser As Jobcard_Serial In Me.Serials
            ' Serial failures set _error but no column error, unlike most checks around them.
            If String.IsNullOrEmpty(ser.serial) Then
                _error = "Serial Number not filled in"
                Return False
            End If

            If Not ser.IsValid Then
                _error = ser.Error
                Return False
            End If

            ' Check for duplicate serial
            If seenSerials.Contains(ser.serial) Then
                SetColumnError("Serials", "Duplicate Serial Number")
                Return False
            End If

            ' The HashSet uses the default string comparer, so serials that differ only in case
            ' count as different.
            seenSerials.Add(ser.serial)

        Next


        ' Check discount allowed
        Me.Stock.loadGroup(False, False)
        ' A discount above the group maximum still passes when an active special is expressed as a
        ' discount percentage (stock.pricing.special.asdiscountperc) or the job allows
        ' above-maximum discounts.
        If Me.discount_perc > Me.Stock.Group.maximum_line_discount Then
            If Not UtilPricing.IsSpecialActive(_ddx, Me.Stock_Unit, Me.Job.Branch, Me.Job.Cust) OrElse Not _ddx.Config.getConfigBool("stock.pricing.special.asdiscountperc", True) Then
                If Not Me.Job.__AllowAboveMaxGroupDiscount Then
                    _error = "Discount larger than maximum allowed by stock group"
                    SetColumnError("discount_perc", _error)
                    Return False
                End If
            End If
        End If

        ' With a special active, a discount on a price at or below the special is rejected only
        ' when both the discount-on-special and special-as-discount settings are off.
        If Me.discount_perc <> 0 AndAlso UtilPricing.IsSpecialActive(_ddx, Me.Stock_Unit, Me.Job.Branch, Me.Job.Cust) Then
            Dim spl As UtilPricing.GenericSpecial = UtilPricing.GetSpecial(_ddx, Me.Stock_Unit, Me.Job.Branch)
            If Me.unitprice_inc <= spl.special_inc Then
                If Not _ddx.Config.getConfigBool("invoice.discount.allow_on_special", True) And Not _ddx.Config.getConfigBool("stock.pricing.special.asdiscountperc", True) Then
                    SetColumnError("discount_perc", "Discount not allowed on item on special")
                    Return False
                End If
            End If
        End If

        ' The below-cost and minimum-markup checks apply only to plain sales: not returns,
        ' discount items, trade-ins or items on special.
        If Not Me.is_return And Not Me.Stock.is_discount And Not Me.Stock.is_trade_in And Not Me.is_tradein And Not UtilPricing.IsSpecialActive(_ddx, Me.Stock_Unit, Me.Job.Branch, Me.Job.Cust) Then

            ' Check costprice is less than sell price for sale items
            If Not Job.__AllowBelowCost AndAlso (Me.costprice > Me.unitprice_exc Or SmartRound(Me.costprice * Me.quantity, 2) > Me.linetotal_exc) Then
                ' Both the unit price and the rounded line total are compared with cost, so a line
                ' total below cost fails even when the unit price is above it.
                _error = "Not allowed to sell below costprice"
                SetColumnError("linetotal_exc", _error)
                Return False
            End If


            ' Check markup for sale items
            If Not Me.Job.allow_belowminstgroupmarkup Then
                ' Markup uses the absolute line total against the cost of the quantity, as in the
                ' Markup getter.
                If Me.Markup < Me.Stock.Group.minimum_markup Then
                    SetColumnError("unitprice_exc", String.Format("Markup {0}% less than group minimum {1}%", Me.Markup, Me.Stock.Group.minimum_markup))
                    Return False
                End If
            End If
        End If


        ' Check if booked quantity equals quantity
        If Me.Stock.is_labour Then
            ' When labour is treated as time, the booked hours must equal the quantity; adding or
            ' removing labour rows already sets quantity to the booked total.
            If _ddx.Config.getConfigBool("jobcard.labour.is_time", True) AndAlso Me.TotalHoursBooked <> Me.quantity Then
                _error = "Booked does not match quantity"
                SetColumnError("lookupcode", _error)
                Return False
            End If

        End If

        ' Quantity must be a whole multiple of sales_multiple when that is not 0 or 1. Example: a
        ' multiple of 6 rejects 8 (8 Mod 6 = 2) and accepts 12.
        If Me.Stock.sales_multiple <> 1 AndAlso Me.Stock.sales_multiple <> 0 AndAlso Me.quantity Mod Me.Stock.sales_multiple <> 0 Then
            SetColumnError("quantity", String.Format("{0} can only be sold in sets of {1}", Me.Stock.stcode, Me.Stock.sales_multiple))
            Return False
        End If

        If Me.Stock.nsiitem Then
            If _ddx.Config.getConfigBool("stock.nsi.require.cost", True) Then
                If Me.costprice = 0 Then
                    SetColumnError("costprice", "Costprice required for NSI item")
                    Return False
                End If

            End If
            ' When stock.nsi.restrict_to_quote is on, NSI items are rejected outright, even with a
            ' cost.
            If _ddx.Config.getConfigBool("stock.nsi.restrict_to_quote", True) Then
                SetColumnError("StCode", "NSI items not allowed")
                Return False
            End If
        End If

        ' Check Vat Type Selected
        If Me.vatno Is Nothing Then
            _error = "Empty VAT type"
            SetColumnError("vattypeno", _error)
            Return False
        End If


        Me.loadVat(False, False)


        ' Check Tax in Selected Tax System
        If Me.Vat.taxsystemno <> Me.Job.taxsystemno Then
            ' The VAT type must belong to the same tax system as the job.
            _error = "Tax Not Part Of Selected Tax System"
            SetColumnError("vattypeno", _error)
            Return False
        End If


        If isloadedJob() Then
            If Me.Job.jobcardtype = "I" Then
                ' Internal jobs accept only the not-applicable VAT type and exclude trade-in and
                ' discount items.
                If Me.vatno <> Me.Job.Taxsystem.NotApplicable().vatno Then
                    _error = "Tax on internal job is always Not Applicable"
                    SetColumnError("vattypeno", _error)
                    Return False
                End If

                If Me.Stock.is_trade_in Or Me.is_tradein Then
                    SetColumnError("", "Trade In items not allowed on internal jobcard")
                    Return False
                End If
                If Me.Stock.is_discount Then
                    SetColumnError("", "Discount items not allowed on internal jobcard")
                    Return False
                End If
            End If

        End If

        ' Mod 1 leaves the fractional part: 2.5 Mod 1 = 0.5 fails, 3 passes.
        If Me.Stock.sales_wholeqty_only AndAlso Me.quantity Mod 1 <> 0 Then
            SetColumnError("quantity", String.Format("{0} can only be sold in whole quantities", Me.Stock.stcode))
            Return False
        End If

        If Me.Stock.is_lot_tracking AndAlso String.IsNullOrEmpty(Me.lot_reference) Then
            ' ModifiedBeforeSave turns this reference into a lot, so it is required before saving.
            SetColumnError("lot_reference", "Lot Reference Required")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Called when labour rows are added or removed so quantity follows the booked hours; setting
    ''' quantity fires the PropertyChanged handler.
    ''' </summary>
    Protected Friend Sub SetQtyToTotalHoursBooked()
        Me.quantity = Me.TotalHoursBooked
    End Sub

    Private ReadOnly Property TotalHoursBooked As Decimal
        Get
            ' Zero for non-labour items; otherwise the sum of HoursBooked over the labour rows.
            If Not Me.Stock.is_labour Then Return 0D


            Dim tot As Decimal
            tot = 0D
            For Each ln As Jobcard_Detail_Labour In Me.Labour
                tot += ln.HoursBooked
            Next

            Return tot
        End Get
    End Property

    Private Sub Serials_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles Serials.ListChanged
        ' List resets are ignored; other additions, removals and edits mark the line changed
        ' through the serials property.
        If e.ListChangedType <> System.ComponentModel.ListChangedType.Reset Then
            Me.PropertyHasChanged("serials")
        End If
    End Sub

#Region "Labour"

    ''' <summary>
    ''' Lets the parent jobcard attach itself through IDetailObject; pricing, VAT and validation
    ''' read Job, so it needs to be set before them.
    ''' </summary>
    Public Sub setParent(ob As Jobcard) Implements IDetailObject(Of Jobcard).setParent
        setJob(ob)
    End Sub

    ''' <summary>
    ''' Rows added through the list's AddNew come initialised on this line's context and already
    ''' linked to this line.
    ''' </summary>
    Private Sub Labour_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles Labour.AddingNew
        Dim det As New Jobcard_Detail_Labour
        det.Init(_ddx)

        det.setJobcardetail(Me)

        e.NewObject = det
    End Sub

    Private Sub Labour_ItemAddedOrRemoved() Handles Labour.ItemAddedOrRemoved
        ' Besides marking the line changed, this resets quantity to the booked hours.
        Me.PropertyHasChanged("labour")
        Me.SetQtyToTotalHoursBooked()
    End Sub

    Private Sub Labour_ItemChanged() Handles Labour.ItemChanged
        Me.PropertyHasChanged("labour")
    End Sub
#End Region


    ''' <summary>
    ''' Returns -1 when reading the stock item throws, and 0 without a stock item.
    ''' </summary>
    Public ReadOnly Property Weight As Decimal
        Get
            Try

                If Me.stockno Is Nothing Then Return 0
                Me.loadStock(False, False)
                Return Me.Stock.mass_kg
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Unlike Weight, errors while loading the stock item propagate.
    ''' </summary>
    Public ReadOnly Property WeightExt As Decimal
        Get
            If Me.stockno Is Nothing Then Return 0
            Me.loadStock(False, False)
            Return Me.Stock.mass_kg * Me.quantity
        End Get
    End Property


    Public ReadOnly Property discount_amount() As Decimal

        Get
            Try


                ' Exclusive unit price × quantity × percent / 100, rounded to 2 places; for
                ' example 15 × 3 × 10% = 4.50. Any exception yields 0.
                Return SmartRound((Me.unitprice_exc * Me.quantity * Me.discount_perc / 100), 2)

            Catch ex As Exception
                Return 0
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Serial numbers joined with commas in list order, for reports; an empty string when there are
    ''' none.
    ''' </summary>
    Public ReadOnly Property __rpt_serialnumbersAsLine As String
        Get
            Me.Serials.Load(Nothing, False)
            Dim lines As New List(Of String)
            Dim result As String
            Dim serial As Jobcard_Serial
            For Each serial In Me.Serials
                lines.Add(serial.serial)
            Next

            result = ""
            result = String.Join(",", lines)

            Return result

        End Get
    End Property

    ''' <summary>
    ''' Switches the line to another NSI item without calling Reset, so price, description, cost and
    ''' VAT are left as they are; the target must be an NSI item or InvalidBizException is thrown.
    ''' </summary>
    Public Sub Change_NSI_Stock_Item(stockno As Integer)

        ' Ensure new item is nsi item
        Dim nsiStock As Stock.Stmaster = _ddx.Load(Of Stock.Stmaster)(stockno)
        If Not nsiStock.nsiitem Then
            Throw New InvalidBizException("Not a NSI Item")
        End If

        ' Set stockno
        Me.stockno = stockno

        ' Reload
        Me.loadStock(False, False)

    End Sub

    Public Property Group_ID As Integer
    ''' <summary>
    ''' On-hand quantity taken directly from the warehouse level of this line's sending warehouse; 0
    ''' without a stock item.
    ''' </summary>
    Public ReadOnly Property InStock As Decimal
        Get
            If Me.stockno Is Nothing Then Return 0D

            loadStock(False, False)

            Dim slvl As Stock_Warehouse_Level
            slvl = Me.Stock.getWarehouseLevel(sending_warehouseno)

            Return slvl.quantity_on_hand
        End Get
    End Property

    ''' <summary>
    ''' On-hand minus the item's confirmed demand, plus this line's own allocation, never below
    ''' zero. Example: on hand 10, confirmed demand 12 and 5 allocated here give 3; demand 20 gives
    ''' 0. Service and NSI items return the full quantity.
    ''' </summary>
    Public Function CalcStockAvailToAllocate() As Decimal

        If Me.stockno Is Nothing Then Return 0D

        loadStock(False, False)

        If Me.Stock.serviceitem Then Return quantity
        If Me.Stock.nsiitem Then Return quantity

        Dim avail As Decimal

        avail = Me.InStock - Me.Stock.confirmed_demand + Me.quantity_allocated

        If avail < 0 Then
            avail = 0
        End If

        Return avail


    End Function

    ''' <summary>
    ''' Before saving changes, links the line to the lot matching its lot reference, calling
    ''' Stock_Lot.FindOrCreate when the loaded lot has a different reference. The lot is cleared
    ''' when there is no stock item, the item is not lot-tracked, or the reference or supplier is
    ''' missing.
    ''' </summary>
    Private Sub Jobdetails_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        ' Make sure the lot matches the lot reference

        If Me.stockno IsNot Nothing Then
            If Me.Stock.is_lot_tracking Then
                If Not String.IsNullOrEmpty(Me.lot_reference) AndAlso Me.stockno IsNot Nothing AndAlso Me.Stock.supplierno IsNot Nothing Then

                    ' See if current lot is the right one
                    If Me.isloadedLot() AndAlso Me.Lot.lot_reference = Me.lot_reference Then

                    Else
                        Me.setLot(melredor.Stock.Stock_Lot.FindOrCreate(_ddx, Me.stockno.Value, Me.lot_reference, Me.Stock.supplierno))

                    End If

                Else
                    setLot(Nothing)
                End If
            Else
                setLot(Nothing)
            End If
        Else
            setLot(Nothing)
        End If
    End Sub

    Public ReadOnly Property StockAvailToAllocate As Decimal
        Get
            Return Me.CalcStockAvailToAllocate
        End Get
    End Property

    ''' <summary>
    ''' Cached production run for recipe items; ClearRecipeProdRun drops it so the next
    ''' RecipeProdRun read builds a new one.
    ''' </summary>
    Dim _run As St_Bom_Production_Run
    Public Sub ClearRecipeProdRun()
        Me._run = Nothing
    End Sub

    ''' <summary>
    ''' Returns the cached run after refreshing its quantity and, when
    ''' stock.bom.recipe.use_invoice_warehouse is on, pointing its output and every ingredient at
    ''' the line's warehouse. Without a cache it builds a run from the item's BOM and applies the
    ''' same settings. Returns Nothing unless the line has a recipe item with a BOM.
    ''' </summary>
    Public ReadOnly Property RecipeProdRun As St_Bom_Production_Run
        Get
            If Me._run IsNot Nothing Then
                Me._run.quantity = Me.RecipeQuantityToManufacture

                If _ddx.Config.getConfigBool("stock.bom.recipe.use_invoice_warehouse", True) Then
                    ' Warehouse output
                    Me._run.receiving_warehouseno = Me.sending_warehouseno

                    For Each ing In Me._run.Components
                        ing.warehouseno = Me.sending_warehouseno
                    Next

                End If


                Return Me._run
            End If


            ' Create new object
            If Me.stockno Is Nothing Then Return Nothing
            Me.loadStock(False, False)
            If Me.Stock.groupno IsNot Nothing Then Me.Stock.loadGroup(False, False)
            If Not Me.Stock.recipeitem Then
                Return Nothing
            End If
            If Not Me.Stock.bom Then Return Nothing

            Dim _bom As Stock.St_Bill_Of_Material
            Dim newRun As St_Bom_Production_Run


            ' BeginSave and EndSave bracket the BOM lookup and run initialisation on the line's
            ' own context, so the new run is saved before its quantity and warehouses are set.
            _ddx.BeginSave(False, False, Nothing, Nothing)
            _bom = St_Bill_Of_Material.forStockItem(_ddx, Me.stockno)

            newRun = New St_Bom_Production_Run

            ' the new run is saved to the db
            newRun.Init(_ddx, _bom)

            _ddx.EndSave(False)


            ' Set the required quantity
            newRun.quantity = Me.RecipeQuantityToManufacture


            If _ddx.Config.getConfigBool("stock.bom.recipe.use_invoice_warehouse", True) Then

                ' Warehouse output
                newRun.receiving_warehouseno = Me.sending_warehouseno

                For Each ing In newRun.Components
                    ing.warehouseno = Me.sending_warehouseno
                Next
            End If

            Me._run = newRun
            Return newRun
        End Get
    End Property

    ''' <summary>
    ''' Looked up fresh on each read, not cached like the production run.
    ''' </summary>
    Public ReadOnly Property BillOfMaterial As melredor.Stock.St_Bill_Of_Material
        Get
            If Me.stockno Is Nothing Then Return Nothing
            Me.loadStock(False, False)
            If Not Me.Stock.bom Then Return Nothing
            Dim _bom As Stock.St_Bill_Of_Material
            _bom = St_Bill_Of_Material.forStockItem(_ddx, Me.stockno)
            Return _bom

        End Get
    End Property

    ''' <summary>
    ''' With a loaded job, the job first runs AssignQuantityToManufacture, which shares the
    ''' quantities out across its lines; without one, the last assigned value is returned.
    ''' </summary>
    Public ReadOnly Property RecipeQuantityToManufacture() As Decimal
        Get
            If Me.isloadedJob() Then
                Me.Job.AssignQuantityToManufacture()
            End If

            Return Me.AssignedQuantityToManufacture
        End Get
    End Property

    ''' <summary>
    ''' Starts at 0, so recipe checks skip manufacturing until a positive value is assigned.
    ''' </summary>
    Protected Friend AssignedQuantityToManufacture As Decimal = 0D


End Class

End Namespace
