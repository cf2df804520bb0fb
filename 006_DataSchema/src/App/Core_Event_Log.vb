Namespace App
''' <summary>
''' Filled by triggers on the tables that subscribers watch (Core_Event_Subscriber.target_table):
''' one row per subscriber of the table for each inserted, changed or deleted row.
''' </summary>
Public Class Core_Event_Log
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_event_log")
        With tbl
            .PrimaryKey("log_id", ddTypes.aInteger)
            .Column("sub_id", ddTypes.aInteger).ForeignKey("core_event_subscriber")
            .Column("pk", ddTypes.aInteger)
            .Column("work_update", ddTypes.aDate)
            .Column("table_action", ddTypes.aString).Length(2)
            For Each t In {"STMASTER stockno EVLOG_STMASTER", "STDETAIL detailno EVLOG_STDETAIL", "STOCK_WH_TRANSFER_ORDER orderno EVLOG_WTO",
                           "STOCK_WH_TRANSFER_ORDER_DETAIL orderdetailno EVLOG_WTO_DETAIL", "ST_ORDER orderno EVLOG_ST_ORDER", "ST_ORDER_DETAIL orderdetailno EVLOG_ST_ORDER_DETAIL"}.Select(Function(x) x.Split(" "c))
                .Trigger(String.Format("CREATE OR ALTER TRIGGER {2} FOR {0} ACTIVE AFTER INSERT OR UPDATE OR DELETE POSITION 20 AS BEGIN INSERT INTO core_event_log (sub_id, pk, work_update, table_action) SELECT sub_id, IIF(DELETING, OLD.{1}, NEW.{1}), CURRENT_DATE, IIF(INSERTING, 'I', IIF(UPDATING, 'U', 'D')) FROM core_event_subscriber WHERE target_table = '{0}'; END", t(0), t(1), t(2)))
            Next
        End With
        Return tbl
    End Function
End Class
End Namespace
