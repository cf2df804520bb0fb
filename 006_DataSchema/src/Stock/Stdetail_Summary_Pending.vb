Namespace Stock
''' <summary>
''' Filled by a trigger on stdetail with each touched stdate and stockno.
''' </summary>
Public Class Stdetail_Summary_Pending
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stdetail_summary_pending")
        With tbl
            .PrimaryKey("summarypendingno", ddTypes.aInteger)
            .Column("datum", ddTypes.aDate)
            .Column("stockno", ddTypes.aInteger)
            .Column("is_new", ddTypes.aBoolean)
            .Trigger("CREATE OR ALTER TRIGGER STDETAIL_SUMMARY_PENDING FOR STDETAIL ACTIVE AFTER INSERT OR UPDATE OR DELETE POSITION 10 AS BEGIN IF (NOT DELETING) THEN INSERT INTO STDETAIL_SUMMARY_PENDING (datum, stockno) VALUES (NEW.stdate, NEW.stockno); IF (DELETING OR (UPDATING AND (NEW.stdate IS DISTINCT FROM OLD.stdate OR NEW.stockno IS DISTINCT FROM OLD.stockno))) THEN INSERT INTO STDETAIL_SUMMARY_PENDING (datum, stockno) VALUES (OLD.stdate, OLD.stockno); END")
        End With
        Return tbl
    End Function
End Class
End Namespace
