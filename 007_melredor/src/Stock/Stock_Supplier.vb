' Stock_Supplier rows link a stock item to a supplier and hold the supplier's stock code, list
' prices, last purchase date and a preferred-supplier flag. Shared methods write these rows
' directly with SQL. setSupplierList upserts a row and then calls UpdateStMaster, which copies the
' preferred supplier's list price, date and stock flag onto the stock master. The transport
' methods build compound ids from the stock and supplier transport ids and turn them back into
' local keys. propStock_Supplier is the per-stock list, and its FindOrAdd creates and saves
' missing rows inside savepoints, retrying after constraint violations.
Namespace Stock
Public Class Stock_Supplier
    Inherits DD.Stock.Stock_Supplier
    Implements IDetailObject(Of Stmaster), ITransportable, ITransportableDictionary
	Public Sub setParent(ob As Stmaster) Implements IDetailObject(Of Stmaster).setParent
		Me.setStock(ob)
	End Sub

	''' <summary>
	''' Clears earlier errors first so stale column errors do not survive a passing check; only the
	''' supplier stock code is checked.
	''' </summary>
	Public Function IsValid() As Boolean
		ClearErrors()

		If String.IsNullOrEmpty(Me.supplier_stcode) Then
			SetColumnError("supplier_stcode", "Supplier Stock Code Required")
			Return False
		End If
		Return True
	End Function

	Public ReadOnly Property Supplier_Name As String
		Get
			' With no supplier number this returns "None" without loading anything; otherwise the
			' supplier is loaded before its trading name is read.
			If Not Me.supplierno.HasValue Then Return "None"
			loadSupplier(False, False)
			Return Supplier.nametrading
		End Get
	End Property

	''' <summary>
	''' Returns the first row matching both keys, or Nothing when there is none.
	''' </summary>
	Public Shared Function ForStockSupplier(ddx As MelreDorContext, stockno As Integer, supplierno As Integer) As Stock_Supplier
		Dim q = New MelreDorQuery(Of Stock_Supplier)(ddx)
		q.AddWhere("stockno", stockno)
		q.AddWhere("supplierno", supplierno)
		q.Run()
		If q.List.Count > 0 Then Return q.List(0)
		Return Nothing
	End Function


	Public Shared Sub UpdateLastBought(ddx As MelreDorContext, stockno As Integer, supplierno As Integer, datebuy As Date)
		Dim sql = <sql>
        update  Stock_Supplier set last_purchased=@datebuy
        where STOCKNO = @stockno AND SUPPLIERNO = @supplierno</sql>.Value
		ddx.runSQL(sql, New With {.stockno = stockno, .supplierno = supplierno, .datebuy = datebuy})
	End Sub

	''' <summary>
	''' Only updates an existing row, so nothing happens when the pair has no row; omitted currency
	''' arguments overwrite stored values with Nothing and 0.
	''' </summary>
	Public Shared Sub UpdateSupplierList(ddx As MelreDorContext, stockno As Integer, supplierno As Integer, list_price As Decimal, list_date As Date, Optional list_currencyno As Integer? = Nothing, Optional list_price_currency As Decimal = 0D)
		Dim sql = <sql>
        update  Stock_Supplier set LIST_PRICE=@list_price,LIST_DATE=@list_date,list_currencyno=@list_currencyno,list_price_currency=@list_price_currency

        where STOCKNO = @stockno AND SUPPLIERNO = @supplierno</sql>.Value
		ddx.runSQL(sql, New With {.stockno = stockno, .supplierno = supplierno, .list_price = list_price, .list_date = list_date, .list_currencyno = list_currencyno, .list_price_currency = list_price_currency})
	End Sub

	''' <summary>
	''' Firebird "update or insert ... matching" upserts on the stock/supplier pair. Inputs are
	''' normalised first: a positive stock_onhand forces has_stock True (5 on hand with has_stock
	''' False is stored as True), but zero on hand does not clear a True flag; a missing list date
	''' becomes today.
	''' </summary>
	Public Shared Sub setSupplierList(ddx As MelreDorContext, stockno As Integer, supplierno As Integer, supstcode As String, list_price As Decimal, list_date As Date?, Optional has_stock As Boolean = False, Optional stock_onhand As Decimal? = Nothing, Optional recommended_price As Decimal? = Nothing, Optional guarantee_months As Integer? = Nothing)
		Dim sql = <sql>
update or insert into Stock_Supplier (STOCKNO, SUPPLIERNO, SUPPLIER_STCODE, LIST_PRICE, LIST_DATE,HAS_STOCK,stock_onhand,recommended_price,guarantee_months)
  values (@stockno,@supplierno,upper(@supstcode),@list_price,@list_date,@has_stock,@stock_onhand,@recommended_price,@guarantee_months)
  matching (STOCKNO,SUPPLIERNO)</sql>.Value
		supstcode = supstcode.ToUpper
		If stock_onhand Is Nothing Then stock_onhand = 0
		If stock_onhand > 0 Then has_stock = True
		If list_date Is Nothing Then list_date = Date.Today
		If recommended_price Is Nothing Then recommended_price = 0
		Try
			' The savepoint lets a failed upsert be undone without abandoning the caller's
			' transaction.
			ddx.Savepoint("suplistupd")
			ddx.runSQL(sql, New With {.stockno = stockno, .supplierno = supplierno, .supstcode = supstcode, .list_price = list_price, .list_date = list_date, .has_stock = has_stock, .stock_onhand = stock_onhand, .recommended_price = recommended_price, .guarantee_months = guarantee_months})
		Catch ee As DatabaseConstraintException
			ddx.SavepointRollback("suplistupd")
			' Another row of this supplier already uses the code, compared without case, so that
			' row is deleted and the call repeats with the already normalised values.
			If ee.ConstraintName = "CC_STOCK_SUPPLIER_SCODE" Then
				ddx.runSQL("delete from stock_supplier where supplierno=@supplierno and upper(SUPPLIER_STCODE)=upper(@supstcode)", New With {.supplierno = supplierno, .supstcode = supstcode})
				setSupplierList(ddx, stockno, supplierno, supstcode, list_price, list_date, has_stock, stock_onhand, recommended_price, guarantee_months)
				' The recursive call has already run UpdateStMaster, so returning here avoids
				' running it twice.
				Return
			Else
				Throw
			End If
		End Try
		' Resyncs the stock master so its supplier price fields follow the preferred row.
		UpdateStMaster(ddx, stockno)
	End Sub

	''' <summary>
	''' Only syncs preferred flags and copies no prices; each stock number becomes a task run by
	''' MPCDBTaskList, whose workers receive their own context, and progress is written to the
	''' console.
	''' </summary>
	Public Shared Sub SetPreferedToStmasterSupplierAll(ddx As MelreDorContext)

		Dim sqlu = <sql>
execute block 
AS
declare variable stockno integer;
declare variable supplierno integer;
begin

 for select stockno,supplierno from stmaster where stmaster.stockno = @stockno
   into :stockno,:supplierno
   do begin
    update stock_supplier set IS_PREFERRED_SUPPLIER=0 where stockno=:stockno and supplierno &lt;&gt; :supplierno and IS_PREFERRED_SUPPLIER=1;
    update stock_supplier set IS_PREFERRED_SUPPLIER=1 where stockno=:stockno and supplierno = :supplierno and IS_PREFERRED_SUPPLIER=0; 
   end


   suspend;  
end                      
                  </sql>.Value
		Dim mt = New MPCDBTaskList(Of Integer)(ddx.getSQLScalarValuesInteger("select stockno from stmaster", Nothing),
											   Sub(ddx2, stockno)
												   ' The integer stock number is substituted into the
												   ' SQL text because the execute block takes no
												   ' parameters.
												   Dim sql = sqlu.Replace("@stockno", stockno)
												   ddx2.runSQL(sql)
											   End Sub)

		AddHandler mt.Progress, Sub(taskperc, taskmsg)
									Console.WriteLine("{0} [w:{1}]", taskmsg, mt.workercount)
								End Sub
		mt.RunAsyncAndWait(ddx)
	End Sub

	''' <summary>
	''' The first loop marks only the supplier named on stmaster as preferred. The second copies
	''' that row's list price rounded to 2 places, date and has_stock onto stmaster. "is distinct
	''' from" treats nulls as comparable values, so the update writes only when a value actually
	''' differs.
	''' </summary>
	Public Shared Sub UpdateStMaster(ddx As MelreDorContext, stockno As Integer)
		Dim sqlu = <sql>
execute block 
AS
declare variable listprice float;
declare variable listdate date;
declare variable stockno integer;
declare variable supplierno integer;
declare variable has_stock integer;
begin

 for select stockno,supplierno from stmaster where stmaster.stockno = @stockno
   into :stockno,:supplierno
   do begin
    update stock_supplier set IS_PREFERRED_SUPPLIER=0 where stockno=:stockno and supplierno &lt;&gt; :supplierno and IS_PREFERRED_SUPPLIER=1;
    update stock_supplier set IS_PREFERRED_SUPPLIER=1 where stockno=:stockno and supplierno = :supplierno and IS_PREFERRED_SUPPLIER=0; 
   end

 for select stockno,list_date,list_price,has_stock from stock_supplier where IS_PREFERRED_SUPPLIER=1 AND stockno = @stockno
   into :stockno,:listdate,:listprice,:has_stock
   do begin
      UPDATE stmaster SET SUPPLISTPRICE=round(:listprice,2),SUPPLISTDATE=:listdate,supplier_has_stock=:has_stock WHERE stockno=:stockno AND (SUPPLISTPRICE is distinct from round(:listprice,2) OR SUPPLISTDATE is distinct from :listdate OR supplier_has_stock is distinct from :has_stock);
   end

   suspend;  
end                      
                  </sql>.Value
		Dim sql = sqlu.Replace("@stockno", stockno)
		ddx.runSQL(sql)
	End Sub
	#Region "Compose String"
	Public Function TransportID() As String Implements ITransportable.TransportID
		' Stock comes first and supplier second; GetLocalIDByTransportID reads the parts back in
		' that order.
		Return TransportableHelper.CompoundIDBuild(Stock.TransportID(), Supplier.TransportID())
	End Function

	Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
		Dim vals = TransportableHelper.CompoundIDParse(id)
		' Each part is resolved to a local key through its own type's transport lookup before the
		' pair is searched.
		Dim stockid = CType(New Stmaster().GetLocalIDByTransportID(ddx, vals(0)), Integer)
		Dim supplierid = CType(New Supplier.Crmaster().GetLocalIDByTransportID(ddx, vals(1)), Integer)

		Dim ssup = ForStockSupplier(ddx, stockid, supplierid)
		If ssup Is Nothing Then Return Nothing
		' Returns the row's own key, not the stock or supplier number.
		Return ssup.stsupplierno

	End Function

	#End Region

	Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
		Dim d = DDbase.TransportDictionary(Me) ' required,  the basetable needs certain information in some cases
		' Bracketed keys carry the related records' transport ids, because local numbers differ
		' between databases.
		d("[supplier.id]") = Supplier.TransportID()
		d("[stock.id]") = Stock.TransportID()

		Return d
	End Function
	Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
		' The transport ids are swapped for local keys before the base load, so the base loader
		' sees valid stockno and supplierno values.
		d("supplierno") = New Supplier.Crmaster().GetLocalIDByTransportID(_ddx, d("[supplier.id]"))
		d("stockno") = New Stmaster().GetLocalIDByTransportID(_ddx, d("[stock.id]"))
		DDbase.BaseLoadFromTransportableDictionary(Me, d)
	End Sub
End Class

Public Class propStock_Supplier
	Inherits MelreDorDetailBindingList(Of Stmaster, Stock_Supplier)
	Public Sub New(stm As Stmaster)
		' The list holds the rows whose stockno matches the master record.
		MyBase.New("stockno", stm, Nothing)
	End Sub
	''' <summary>
	''' Loads the list without forcing a reload and scans it all, so if several rows match, the last
	''' one wins.
	''' </summary>
	Public Function Find(supplierno As Integer?) As Stock_Supplier
		If Not supplierno.HasValue Then Return Nothing

		Dim retval As Stock_Supplier = Nothing
		Me.Load(Nothing, False)
		For Each ss In Me
			If ss.supplierno = supplierno Then retval = ss
		Next
		Return retval
	End Function

	''' <summary>
	''' A new row takes its default code and list price from the master. It is saved only when the
	''' master has a context and a nonzero stockno; otherwise it is only added to the list.
	''' </summary>
	Public Function FindOrAdd(ddx As MelreDorContext, supplierno As Integer) As Stock_Supplier
		Dim retval As Stock_Supplier = Nothing
		retval = Find(supplierno)
		If retval Is Nothing Then
			Dim str As New Stock_Supplier
			str._ddx = ddx
			str.supplierno = supplierno
			str.supplier_stcode = _master.supplierstno
			str.list_price = _master.supplistprice
			If Not _master._ddx Is Nothing AndAlso _master.stockno <> 0 Then
				str.stockno = _master.stockno
				Dim done As Boolean = False
				Dim dupcounter As Integer = 1
				While Not done
					Try
						ddx.Savepoint("stocksupplierFindOrAdd")
						ddx.Save(str)
						done = True
					Catch dbx As DatabaseConstraintException
						ddx.SavepointRollback("stocksupplierFindOrAdd")
						If dbx.ConstraintName = "CC_STOCK_SUPPLIER_SCODE" Then
							'duplicate code - increment it and retry
							If dupcounter > 25 Then Throw
							' The code is cut to 40 characters and given a counter suffix, so
							' "-DUP1" through "-DUP25" are tried before the constraint error is
							' rethrown.
							str.supplier_stcode = $"{Left(_master.supplierstno, 40)}-DUP{dupcounter}"
							done = False
							dupcounter += 1
						Else
							If dbx.ConstraintName = "U_STOCK_SUPPLIER" Then
								'already a record in the database, load and retry the find
								Me.Load(ddx, True)
								Return FindOrAdd(ddx, supplierno)
							End If
							Throw
						End If
					Catch ex As Exception
						' Constraint errors rethrown inside the earlier Catch do not reach this
						' block; any other failure rolls back the whole transaction, not just the
						' savepoint.
						ddx.RollbackTransaction()
						Throw
					End Try
				End While
			End If
			' The row joins the list whether or not it was saved.
			Me.Add(str)
			retval = str
		End If
		Return retval
	End Function


End Class
End Namespace
