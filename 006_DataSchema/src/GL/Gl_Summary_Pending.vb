Namespace GL
''' <summary>
''' Filled by a trigger on gldetail with each touched gldate.
''' </summary>
Public Class Gl_Summary_Pending
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_summary_pending")
        With tbl
            .PrimaryKey("glsummarypending_no", ddTypes.aInteger)
            .Column("gldate", ddTypes.aDate)
            .Trigger("CREATE OR ALTER TRIGGER GLDETAIL_SUMMARY_PENDING FOR GLDETAIL ACTIVE AFTER INSERT OR UPDATE OR DELETE POSITION 10 AS BEGIN IF (NOT DELETING) THEN INSERT INTO GL_SUMMARY_PENDING (gldate) VALUES (NEW.gldate); IF (DELETING OR (UPDATING AND NEW.gldate IS DISTINCT FROM OLD.gldate)) THEN INSERT INTO GL_SUMMARY_PENDING (gldate) VALUES (OLD.gldate); END")
        End With
        Return tbl
    End Function
End Class
End Namespace
