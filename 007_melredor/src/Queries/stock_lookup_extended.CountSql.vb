' Builds the SQL text that counts the rows of the extended stock lookup, for the class derived
' from DDBaseGeneric(Of stock_lookup_extended), which reads it through the overridden
' __SQL_Count_All property. The query is written in Firebird SQL: LIST, iif and CAST('TODAY' AS
' DATE) are Firebird features. It sits in a VB XML literal with a CDATA section, so the comparison
' signs and quotes in the SQL need no escaping, and .Value returns the text exactly as written.
' Four CTEs (last_take, last_inv_detailno, allsuppliers, bomlookup) each group by one stock key.
' Joined on that key, each of them adds at most one row per STMASTER item.
Imports System.Runtime.Serialization

Namespace Queries
Partial Public Class stock_lookup_extended
    Inherits DDBaseGeneric(Of stock_lookup_extended)

    ''' <summary>
    ''' IgnoreDataMember keeps this SQL text out of DataContract serialization. Because every join
    ''' is a LEFT JOIN and there is no WHERE clause, each STMASTER row appears at least once. For
    ''' example, an item that was never invoiced gets NULL from last_inv_detailno and from
    ''' INV_INVOICE_DETAIL, and it still adds 1. The count(*) depends only on the FROM and join
    ''' clauses. The computed columns, such as DaysSinceSold (NULL when the year is 1) or
    ''' turnover_ratio (999 when stock exists but AVERAGESALES is 0), can change without affecting
    ''' the result. Joins on stock_supplier and buyunit match on two keys, so they add rows only
    ''' when a pair appears more than once.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The count wraps the full row select as a derived table, so it counts joined rows,
            ' not distinct STMASTER rows. STOCK_COMBINATION is joined through its lowest master
            ' per item, so an item linked to two masters still adds 1 to the count. Any join added
            ' here that can match more than one row will raise the count the same way.
            Return _
            <sql><![CDATA[SELECT count(*) FROM (with last_take as (
select stockno,max(date_generated) as last_take_date from STOCK_TAKE
inner join STOCK_TAKE_DETAIL on (STOCK_TAKE_DETAIL.TAKENO = STOCK_TAKE.TAKENO)
where STOCK_TAKE.IS_PROCESSED = 1
group by stockno
), 
last_inv_detailno as (
SELECT max(INVOICEDETAILNO) as lastinvoicedetailno,stockno
FROM INV_INVOICE_DETAIL
group by stockno
),
allsuppliers as (
select stockno,sum(stock_onhand) as allsuppliers_stock_onhand from STOCK_SUPPLIER
where DO_NOT_USE = 0
group by stockno
),
bomlookup as (
select ST_BILL_OF_MATERIAL_COMPONENT.stockno as component_stockno,LIST(STMASTER.STCODE) as main_stcode 
from 
ST_BILL_OF_MATERIAL_COMPONENT
inner join ST_BILL_OF_MATERIAL on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
inner join STMASTER on (ST_BILL_OF_MATERIAL.STOCKNO = STMASTER.STOCKNO)
group by ST_BILL_OF_MATERIAL_COMPONENT.stockno
)

SELECT
  STBINLOCATIONS.DESCRIPTION AS BinLoc,
  STMASTER.BARCODE,
  STMASTER.DATEBOUGHT,
  STMASTER.DATESOLD,
  STMASTER.DESCRIPTION1,
  STGROUPS.DISPLAY_TEXT AS StockGroup,
  CRMASTER.CRCODE,
  CRMASTER.NAMEREGISTERED as supplier_namereg,
  CRMASTER.NAMETRADING as supplier_nametrade,  
  STMASTER.STCODE,
  STMASTER.AVECOPR,
  STMASTER.INSTOCK,  
  STMASTER.STOCK_AVAILABLE,
  STMASTER.STOCK_RESERVED,
  stmaster.onorder,
  (stmaster.STOCK_AVAILABLE+stmaster.onorder) as available_plus_onorder,
  STMASTER.ISACTIVE,
  STMASTER.STOCKNO,
  STMASTER.SUPPLISTDATE,
  STMASTER.SUPPLISTPRICE,      
  iif(Extract(YEAR FROM STMASTER.DATESOLD) = 1, NULL, (CAST('TODAY' AS DATE) - STMASTER.DATESOLD)) AS DaysSinceSold,
  iif(Extract(YEAR FROM STMASTER.DATEBOUGHT) = 1, NULL, (CAST('TODAY' AS DATE) - STMASTER.DATEBOUGHT)) AS DaysSinceBought,
  iif((Extract(YEAR FROM STMASTER.DATEBOUGHT) > 1 AND Extract(YEAR FROM STMASTER.DATESOLD) > 1), (STMASTER.DATESOLD - STMASTER.DATEBOUGHT), NULL) AS DaysBetweenBoughtSold,
  Round(coalesce(CAST(STMASTER.AVECOPR AS DOUBLE PRECISION) * CAST(STMASTER.INSTOCK AS DOUBLE PRECISION), 0), 2) AS AvgCostExt,
  Round(coalesce(CAST(STMASTER.SUPPLISTPRICE AS DOUBLE PRECISION) / cast(buyunit.UNIT_QUANTITY AS DOUBLE PRECISION) * CAST(STMASTER.INSTOCK AS DOUBLE PRECISION), 0), 2) AS SuppListExt,
  STGROUPS.ROOT_DISPLAY_TEXT,
  STMASTER.IS_WEB,
  0 AS selected,
  STMASTER.PRICELIST1,
  STMASTER.PRICELIST2,
  STMASTER.PRICELIST3,
  STMASTER.PRICELIST4,
  STMASTER.PRICELIST5,
  STMASTER.PRICELIST6,
  STMASTER.PRICELIST7,
  STMASTER.PRICELIST8,
  STMASTER.PRICELIST9,
  STMASTER.PRICELIST10,
  STMASTER.VALUATIONMETHOD,
  STMASTER.PRICING_METHOD,
  STMASTER.IS_SCALEITEM,
  STMASTER.IS_TRADE_IN,
  STMASTER.DELETE_,
  STMASTER.VATNOPURCHASES,
  STMASTER.VATNOSALES,
  STMASTER.HASPIC,
  STMASTER.SUPPLIERSTNO,
  STMASTER.SUPPLIER_HAS_STOCK, 
  STMASTER.BRAND_NAME,
  vatpur.DESCRIPTION AS vatpur,
  vatsale.DESCRIPTION AS vatsale,
  taxsyspur.DESCRIPTION AS vatsyspur,
  taxsyssale.DESCRIPTION AS taxsyssale,
  Round(iif(STMASTER.AVECOPR = 0, 100, (mainunit.PR10_EXC - STMASTER.AVECOPR) / CAST(STMASTER.AVECOPR AS DOUBLE PRECISION) * 100), 2) AS mu,
  Round(iif(mainunit.PR10_EXC = 0, 0,  (mainunit.PR10_EXC - STMASTER.AVECOPR) / mainunit.PR10_EXC  * 100), 2) AS margin_avgcost,
  Round(iif(mainunit.PR10_EXC = 0, 0,  (mainunit.PR10_EXC - STMASTER.LAST_PURCHASE_COST) / mainunit.PR10_EXC  * 100), 2) AS margin_lastpurchase,
  STMASTER.LAST_PURCHASE_COST,
  STMASTER.MAIN_UNITNO,
  STMASTER.SERVICEITEM,
  buyunit.UNIT_NAME AS buyunit_name,
  buyunit.UNIT_QUANTITY AS buyunit_qty,
  STMASTER.BUYING_UNITNO,
  STMASTER.NSIITEM,
  STMASTER.USE_GROUP_PRICING,
  mainunit.INC_OR_EXC as su_inc_or_exc,
  mainunit.PRICETYPE as su_fixedormarkup,
  mainunit.MARKUP10 as su_markup10,   
  iif(mainunit.MARKUP10=-100,0,round(mainunit.MARKUP10/(mainunit.MARKUP10+100)*100) ) as su_margin10,
  mainunit.PR1_EXC,  
  mainunit.PR2_EXC,
  mainunit.PR3_EXC,
  mainunit.PR4_EXC,
  mainunit.PR5_EXC,
  mainunit.PR6_EXC,
  mainunit.PR7_EXC,
  mainunit.PR8_EXC,
  mainunit.PR9_EXC,
  mainunit.PR10_EXC,
  mainunit.PR1_INC,  
  mainunit.PR2_INC,
  mainunit.PR3_INC,
  mainunit.PR4_INC,
  mainunit.PR5_INC,
  mainunit.PR6_INC,
  mainunit.PR7_INC,
  mainunit.PR8_INC,
  mainunit.PR9_INC,
  mainunit.PR10_INC,
  mainunit.VISIBLE_SALES,
  mainunit.SPECIAL_BEGIN,
  mainunit.SPECIAL_END,
  mainunit.SPECIAL_EXC,
  mainunit.SPECIAL_INC,
  mainunit.special_while_stocklasts,
  mainunit.SPECIAL_RESTRICTION,
  iif((CURRENT_DATE >= mainunit.SPECIAL_begin AND CURRENT_DATE <= mainunit.SPECIAL_END) OR (CURRENT_DATE >= mainunit.SPECIAL_l2_begin AND CURRENT_DATE <= mainunit.SPECIAL_l2_END),1,0) as SPECIAL_ACTIVE,
  mainunit.SPECIAL_L2_BEGIN,
  mainunit.SPECIAL_L2_END,
  mainunit.SPECIAL_L2_DISCOUNT_PERC,
  STMASTER.DESCRIPTION2,       
  iif(STMASTER.MEMO is null,1,0) as is_longdescription_empty,
  STMASTER.MASS_KG,            
  STMASTER.WIDTH_,
  STMASTER.LENGTH_,
  STMASTER.HEIGHT_,
  STMASTER.SERIALNO as serialnumbertracking,
  STMASTER.IS_WEB_FEATURED,
  iif(STMASTER.AVERAGESALES=0 OR STMASTER.INSTOCK = 0,iif(STMASTER.INSTOCK = 0,0,999),cast(STMASTER.INSTOCK as DOUBLE PRECISION)/STMASTER.AVERAGESALES) as turnover_ratio,
  STMASTER.AVERAGESALES,
  STMASTER_CUSTOM_LIST1.DESCRIPTION as customlist1_description,
  STMASTER_CUSTOM_LIST2.DESCRIPTION AS customlist2_description,
  STMASTER_CUSTOM_LIST3.DESCRIPTION AS customlist3_description,
  STMASTER_CUSTOM_LIST4.DESCRIPTION AS customlist4_description,
  STMASTER.GROUPNO as stockgroupno,
  STOCK_STATUS.NAME as statusname,
  STMASTER.WEBSHOP_VIRTUALITEM,
  COMBOMASTER.STCODE AS masteritemcode,
  COMBOMASTER.stockno as masteritemstockno,  
  iif(COMBOMASTER.stockno is null,0,1) as is_webcombo,
  STMASTER.IS_CONSIGNMENT,
  STMASTER.DATE_ADDED,
  STMASTER.IS_QUICKSALE,
  STMASTER.IS_DISCONTINUED,
  STMASTER.MODEL,
  STMASTER.MINORDER,      
  STMASTER.REORDERLEVEL,
  STMASTER.REORDERQTYMANUAL,
  stmaster.is_on_sale,
  stmaster.stock_shortage,                      
  stmaster.confirmed_demand,
  STOCK_CONDITION.DESCRIPTION as stock_condition,
  STMASTER.BOM,
  STMASTER.RECIPEITEM,
  STMASTER.WEB_BACKORDERTYPE,
  coalesce(stmaster.instock,0)-coalesce(stmaster.confirmed_demand,0) as STOCK_UNRESERVED,
  STMASTER.EDITDATE,
  STMASTER.HAS_COMMISSION,   
  COMBOMASTER.IS_WEB as masterisweb,     
  iif(coalesce(STMASTER.IS_WEB,0) = 1,1,coalesce(COMBOMASTER.IS_WEB,0))  as itemonweb,
  stmaster.IS_LABOUR,
  STMASTER.IS_GIFTVOUCHER,
  stmaster.is_discount,
  STMASTER.IS_LOT_TRACKING,
  STMASTER.SALES_MULTIPLE,
  STMASTER.BESTBEFORE_DAYS,
  stmaster.sales_wholeqty_only,
  STOCK_WAREHOUSE.name as DefaultWarehouse,
  stmaster.web_showprice,
  stmaster.AVAILABLE_FOR_ORDER,
  last_take.last_take_date,
  STOCK_VOLUME_DISCOUNT.NAME as STOCK_VOLUME_DISCOUNT_NAME,
  (               
   select count(distinct STOCK_COMBINATION.MASTERSTOCKNO) from STOCK_COMBINATION where STOCK_COMBINATION.LINKEDSTOCKNO =  STMASTER.STOCKNO                                                                       
  ) as mastercount,
  stock_supplier.STOCK_ONHAND as supplier_stock_onhand,
  STMASTER.CUSTOM_BOOL_1,
  STMASTER.CUSTOM_BOOL_2,
  STMASTER.CUSTOM_BOOL_3,
  STMASTER.COLOUR,
  stmaster.supplier_overhead_percent,            
  (stmaster.LAST_PURCHASE_COST*(1.0 + vatsale.RATE)) as LastPurchaseCostIncl,
  (cast(stmaster.AVECOPR as double precision)*(1.0 + vatsale.RATE)) as AvgCostIncl,
  INV_INVOICE_DETAIL.UNITPRICE_INC as last_invoice_unitpriceincl,
  allsuppliers.allsuppliers_stock_onhand as allsuppliers_stock_onhand,
  bomlookup.main_stcode as componentof,
  iif(bomlookup.main_stcode is null,0,1) as is_component

FROM
  STMASTER                   
  left join last_take on last_take.stockno = stmaster.stockno
  left join last_inv_detailno on last_inv_detailno.stockno = stmaster.stockno
  left join INV_INVOICE_DETAIL on INV_INVOICE_DETAIL.INVOICEDETAILNO = last_inv_detailno.lastinvoicedetailno           
  left join bomlookup on bomlookup.component_stockno = stmaster.stockno              
  LEFT JOIN STOCK_UNIT_PRICE mainunit ON STMASTER.MAIN_UNITNO = mainunit.PRICENO
  LEFT JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN STBINLOCATIONS ON STMASTER.BIN = STBINLOCATIONS.GROUPNO
  LEFT JOIN C_VATTABLE vatpur ON STMASTER.VATNOPURCHASES = vatpur.VATNO
  LEFT JOIN C_VATTABLE vatsale ON STMASTER.VATNOSALES = vatsale.VATNO
  LEFT JOIN C_TAX_SYSTEM taxsyspur ON vatpur.TAXSYSTEMNO = taxsyspur.TAXSYSTEMNO
  LEFT JOIN C_TAX_SYSTEM taxsyssale ON vatsale.TAXSYSTEMNO = taxsyssale.TAXSYSTEMNO
  LEFT JOIN STOCK_UNIT_PRICE buyunit ON buyunit.STOCKNO = STMASTER.STOCKNO AND STMASTER.BUYING_UNITNO = buyunit.PRICENO
  LEFT JOIN STMASTER_CUSTOM_LIST1 ON STMASTER.CUSTOM_LIST1NO = STMASTER_CUSTOM_LIST1.CUSTOMLIST1NO
  LEFT JOIN STMASTER_CUSTOM_LIST2 ON STMASTER.CUSTOM_LIST2NO = STMASTER_CUSTOM_LIST2.CUSTOMLIST2NO
  LEFT JOIN STMASTER_CUSTOM_LIST3 ON STMASTER.CUSTOM_LIST3NO = STMASTER_CUSTOM_LIST3.CUSTOMLIST3NO
  LEFT JOIN STMASTER_CUSTOM_LIST4 ON STMASTER.CUSTOM_LIST4NO = STMASTER_CUSTOM_LIST4.CUSTOMLIST4NO
  LEFT JOIN STOCK_STATUS ON STMASTER.STATUSNO = STOCK_STATUS.STOCKSTATUSNO
  LEFT JOIN (select LINKEDSTOCKNO, min(MASTERSTOCKNO) as MASTERSTOCKNO from STOCK_COMBINATION group by LINKEDSTOCKNO) firstcombo ON firstcombo.LINKEDSTOCKNO = STMASTER.STOCKNO
  LEFT JOIN STMASTER COMBOMASTER ON firstcombo.MASTERSTOCKNO = COMBOMASTER.STOCKNO
  left join STOCK_CONDITION on (STMASTER.CONDITIONNO = STOCK_CONDITION.STOCKCONDITIONNO)
  left join STOCK_WAREHOUSE on STOCK_WAREHOUSE.WAREHOUSENO = STMASTER.DEFAULT_WAREHOUSENO
  left join STOCK_VOLUME_DISCOUNT on (STMASTER.VOLDISCOUNT = STOCK_VOLUME_DISCOUNT.STOCK_VOLUME_DISCOUNTNO)   
  left join stock_supplier on stmaster.stockno = stock_supplier.stockno and stmaster.supplierno = stock_supplier.SUPPLIERNO
  left join allsuppliers on allsuppliers.stockno = stmaster.stockno
)]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
