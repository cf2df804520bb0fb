' Raises an alert when active items' stock plus quantity on order is at or below a positive
' reorder level. A configured warehouse number above zero counts that warehouse's level rows,
' restricted by the physical-stock filter. Otherwise item totals are queried, and service, nsi and
' trade-in items are left out. The check interval, in minutes, comes from configuration.
Imports melredor.Stock

Public Class StockLevelAlert
    Implements IAlert

    Public Function GetInterval(ddx As MelreDorContext) As TimeSpan Implements IAlert.GetInterval
        Return TimeSpan.FromMinutes(ddx.Config.getConfigInt("stock.levels.alert.interval"))
    End Function

    Public Function HasAlert(ddx As MelreDorContext) As AlertResult Implements IAlert.HasAlert
        Dim alertcount As Long
        ' The check is on by default and stops only when the setting is explicitly false.
        If Not ddx.Config.getConfigBool("stock.levels.alert", True) Then Return AlertResult.No
        alertcount = 0
        Dim whno = ddx.Config.getConfigInt("stock.levels.alert.warehouseno")
        If whno > 0 Then
            ' The trailing AND is completed by Stmaster.SQLWHERE_PhysicalStock, which must supply
            ' the final condition.
            Dim xsql = <sql><![CDATA[
select count(*) from STOCK_WAREHOUSE_LEVEL 
inner join STMASTER on (STOCK_WAREHOUSE_LEVEL.STOCKNO = STMASTER.STOCKNO)
WHERE
isactive = 1
AND
STOCK_WAREHOUSE_LEVEL.reorderlevel > 0
AND
(STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND+STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_ORDER) <= STOCK_WAREHOUSE_LEVEL.reorderlevel
AND
warehouseno = @warehouseno
AND
                      ]]></sql>.Value & Stmaster.SQLWHERE_PhysicalStock
            alertcount = ddx.getSQLvalueLong(xsql, New With {.warehouseno = whno})
            If alertcount > 0 Then
                ' The warehouse is loaded only to put its name in the message.
                Dim wh = ddx.Load(Of Stock_Warehouse)(whno)
                Return New AlertResult(String.Format(TR("There are {0} items below the Reorder Level in warehouse '{1}'", "stock.levels.alert.message.warehouse"), alertcount, wh.name))
            End If
        Else
            Dim qsr = New MelreDorQuery(Of Stmaster)(ddx)
            ' Reaching the level counts: instock 3 plus onorder 2 against a reorderlevel of 5
            ' raises the alert.
            qsr.AddCustomWhere("(instock+onorder) <= reorderlevel")
            qsr.AddWhere("serviceitem", False)
            qsr.AddWhere("nsiitem", False)
            qsr.AddWhere("is_trade_in", False)
            qsr.AddWhere("isactive", True)
            qsr.AddWhere("reorderlevel", ">", 0)
            alertcount = qsr.Count()
            If alertcount > 0 Then
                Return New AlertResult(String.Format(TR("There are {0} items below the Reorder Level", "stock.levels.alert.message"), alertcount))
            End If
        End If

        Return AlertResult.No
    End Function


End Class
