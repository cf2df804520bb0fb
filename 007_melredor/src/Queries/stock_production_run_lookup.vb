' Supplies the SQL behind this row type: one select for the rows and one count over the same
' select. Each run is inner-joined to its stock item and left-joined to employee, receiving
' warehouse, project and approving employee, so runs missing those links still appear with NULL
' columns. Column aliases match the property keys, so both queries must change together with the
' mapping methods.
Namespace Queries
    Partial Public Class stock_production_run_lookup
        Inherits DDBaseGeneric(Of stock_production_run_lookup)

        <Runtime.Serialization.IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' The four flags and selected are constant 0 columns. is_breakup is 0 only when
                ' MODE is 'M', so any other mode, or NULL, gives 1. list() joins a run's sales
                ' order numbers into one string, and a run with none gives NULL.
                Return <sql><![CDATA[SELECT
  ST_BOM_PRODUCTION_RUN.PRODRUNNO,
  ST_BOM_PRODUCTION_RUN.BOMNO,
  ST_BOM_PRODUCTION_RUN.STOCKNO,
  ST_BOM_PRODUCTION_RUN.QUANTITY,
  ST_BOM_PRODUCTION_RUN.PRODUCTION_DATE,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  ST_BOM_PRODUCTION_RUN.IS_COMPLETE,
  ST_BOM_PRODUCTION_RUN.AUDITNO,
  EMPLOYEES.EMPCODE,
  ST_BOM_PRODUCTION_RUN.START_DATE, 
  0 as stock_needed,
  0 as transfer_needed,
  0 as allocation_needed,
  0 as production_ready,
  ST_BOM_PRODUCTION_RUN.IS_APPROVED,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  ST_BOM_PRODUCTION_RUN.DESCRIPTION as description_note,
  C_PROJECTS.PROJECT_NAME,
  0 as selected,
  emp_approver.empcode as approver_empcode,
  ST_BOM_PRODUCTION_RUN.APPROVED_DATE,
  iif(ST_BOM_PRODUCTION_RUN.MODE = 'M',0,1) as is_breakup,
  (SELECT list(salesorderno) FROM St_Bom_Prod_Run_Salesorder WHERE St_Bom_Prod_Run_Salesorder.PRODRUNNO = ST_BOM_PRODUCTION_RUN.PRODRUNNO) as associated_salesorders
FROM
  STMASTER
  INNER JOIN ST_BOM_PRODUCTION_RUN ON ST_BOM_PRODUCTION_RUN.STOCKNO = STMASTER.STOCKNO
  left join EMPLOYEES on (ST_BOM_PRODUCTION_RUN.EMPLOYEENO = EMPLOYEES.EMPNO)
  left join STOCK_WAREHOUSE on (ST_BOM_PRODUCTION_RUN.RECEIVING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO)
  left join C_PROJECTS on (ST_BOM_PRODUCTION_RUN.PROJECTNO = C_PROJECTS.PROJECTNO)
  left join EMPLOYEES as emp_approver on (ST_BOM_PRODUCTION_RUN.APPROVED_BY = emp_approver.EMPNO)
]]></sql>.Value
            End Get
        End Property


        <Runtime.Serialization.IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' Wraps the exact select above as a subquery, so the count always matches the rows
                ' __SQL_Select_All returns. Any edit to one query must be copied into the other.
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  ST_BOM_PRODUCTION_RUN.PRODRUNNO,
  ST_BOM_PRODUCTION_RUN.BOMNO,
  ST_BOM_PRODUCTION_RUN.STOCKNO,
  ST_BOM_PRODUCTION_RUN.QUANTITY,
  ST_BOM_PRODUCTION_RUN.PRODUCTION_DATE,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  ST_BOM_PRODUCTION_RUN.IS_COMPLETE,
  ST_BOM_PRODUCTION_RUN.AUDITNO,
  EMPLOYEES.EMPCODE,
  ST_BOM_PRODUCTION_RUN.START_DATE, 
  0 as stock_needed,
  0 as transfer_needed,
  0 as allocation_needed,
  0 as production_ready,
  ST_BOM_PRODUCTION_RUN.IS_APPROVED,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  ST_BOM_PRODUCTION_RUN.DESCRIPTION as description_note,
  C_PROJECTS.PROJECT_NAME,
  0 as selected,
  emp_approver.empcode as approver_empcode,
  ST_BOM_PRODUCTION_RUN.APPROVED_DATE,
  iif(ST_BOM_PRODUCTION_RUN.MODE = 'M',0,1) as is_breakup,
  (SELECT list(salesorderno) FROM St_Bom_Prod_Run_Salesorder WHERE St_Bom_Prod_Run_Salesorder.PRODRUNNO = ST_BOM_PRODUCTION_RUN.PRODRUNNO) as associated_salesorders
FROM
  STMASTER
  INNER JOIN ST_BOM_PRODUCTION_RUN ON ST_BOM_PRODUCTION_RUN.STOCKNO = STMASTER.STOCKNO
  left join EMPLOYEES on (ST_BOM_PRODUCTION_RUN.EMPLOYEENO = EMPLOYEES.EMPNO)
  left join STOCK_WAREHOUSE on (ST_BOM_PRODUCTION_RUN.RECEIVING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO)
  left join C_PROJECTS on (ST_BOM_PRODUCTION_RUN.PROJECTNO = C_PROJECTS.PROJECTNO)
  left join EMPLOYEES as emp_approver on (ST_BOM_PRODUCTION_RUN.APPROVED_BY = emp_approver.EMPNO)
)]]></sql>.Value
            End Get
        End Property

    End Class
End Namespace
