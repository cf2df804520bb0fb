' Warehouse entity with shared helpers to look warehouses up by name, create one on demand, list
' active ones, find a warehouse's branch, and move one stock line of an audit to another
' warehouse. ChangeWarehouse writes several tables between BeginSave and EndSave on the context
' and rolls back on failure.
Imports melredor.DD.Stock

Namespace Stock
Public Class Stock_Warehouse
    Inherits melredor.DD.Stock.Stock_Warehouse

    ''' <summary>
    ''' Binds the context and marks the warehouse active; forName calls this before setting the name
    ''' and saving.
    ''' </summary>
    Public Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx
        Me.is_active = True
    End Sub

    ''' <summary>
    ''' The invoice and credit note headers are matched on auditno alone, while their detail rows
    ''' and stdetail are also limited to stockno. Any exception rolls back the transaction and is
    ''' rethrown with its stack trace kept.
    ''' </summary>
    Public Shared Sub ChangeWarehouse(ByVal ddx As MelreDorContext, ByVal auditno As Integer, ByVal stockno As Integer, ByVal newwarehouseno As Integer)
        Try
            ddx.BeginSave(False, False, Nothing, Nothing)
            Dim prm = New With {.auditno = auditno, .stockno = stockno, .warehouseno = newwarehouseno}

            ddx.runSQL("UPDATE INV_INVOICE SET SENDING_WAREHOUSENO=@warehouseno WHERE auditno=@auditno", prm)
            ddx.runSQL("UPDATE INV_INVOICE_DETAIL SET SENDING_WAREHOUSENO=@warehouseno WHERE invoiceno in (select invoiceno from inv_invoice where auditno=@auditno) AND stockno=@stockno", prm)

            ddx.runSQL("UPDATE INV_CREDITNOTE SET RECEIVING_WAREHOUSENO=@warehouseno WHERE auditno=@auditno", prm)
            ddx.runSQL("UPDATE INV_CREDITNOTE_DETAIL SET RECEIVING_WAREHOUSENO=@warehouseno WHERE creditnoteno in (select creditnoteno from INV_CREDITNOTE where auditno=@auditno) AND stockno=@stockno", prm)

            ddx.runSQL("UPDATE stdetail SET WAREHOUSENO=@warehouseno WHERE auditno=@auditno AND stockno=@stockno", prm)

            ddx.EndSave(False)
        Catch ex As Exception
            ddx.RollbackTransaction()
            AppCore.Utils.PreserveStackTrace(ex)
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Matches the trimmed name case-insensitively and returns the first hit, or Nothing for an
    ''' empty name or no match.
    ''' </summary>
    Public Shared Function findByName(ByVal ddx As MelreDorContext, ByVal whname As String) As Stock_Warehouse
        If String.IsNullOrEmpty(whname) Then
            Return Nothing
        End If

        whname = whname.Trim

        Dim dblist = New MelreDorQuery(Of Stock_Warehouse)(ddx)
        dblist.addWhereStringInsensitive("name", whname)
        dblist.Run()

        If dblist.List.Count = 0 Then
            Return Nothing
        End If

        Return dblist.List(0)
    End Function

    ''' <summary>
    ''' A created warehouse keeps the name as given, untrimmed, while the lookup trims it.
    ''' </summary>
    Public Shared Function forName(ByVal ddx As MelreDorContext, ByVal whname As String) As Stock_Warehouse
        If String.IsNullOrEmpty(whname) Then
            Return Nothing
        End If

        Dim wh = findByName(ddx, whname)
        If wh IsNot Nothing Then
            Return wh
        End If

        ' Need to create a default warehouse
        wh = New Stock_Warehouse
        wh.Init(ddx)
        wh.name = whname
        ddx.Save(wh)

        Return wh
    End Function

    Public Shared Function ActiveWarehouses(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of Stock_Warehouse)
        Dim dblist = New MelreDorQuery(Of Stock_Warehouse)(ddx)
        dblist.AddWhere("is_active", True)
        dblist.Run()
        Return dblist.List
    End Function

    ''' <summary>
    ''' Takes the first c_branches row that points at this warehouse; with none, it falls back to
    ''' the context's default branch.
    ''' </summary>
    Public Function GetWarehouseBranchno(ByVal ddx As MelreDorContext) As Integer

        Dim branchno = ddx.getSQLvalueInt("select branchno from c_branches where warehouseno = @warehouseno rows 1",
            New With {.warehouseno = Me.warehouseno})

        If branchno IsNot Nothing Then
            Return branchno.Value
        End If

        Return ddx.DefaultBranchNo
    End Function


End Class
End Namespace
