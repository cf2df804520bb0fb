Namespace History
''' <summary>
''' The HS_DEL_ history tables hold the base table's columns plus c_modified.
''' </summary>
Friend Module HsDel
    ''' <summary>
    ''' AFTER DELETE trigger on the base table that copies the deleted row into hs, stamped with the time of the delete.
    ''' </summary>
    Friend Function Trigger(hs As ddTable, baseTable As String) As String
        Dim cols = hs.Columns.Select(Function(c) c._colname).Where(Function(c) c <> "c_modified").ToList
        Return String.Format("CREATE OR ALTER TRIGGER {0} FOR {1} ACTIVE AFTER DELETE POSITION 0 AS BEGIN UPDATE OR INSERT INTO {2} ({3}, c_modified) VALUES (OLD.{4}, CURRENT_TIMESTAMP) MATCHING ({5}); END",
                             baseTable.ToUpperInvariant & "_HS", baseTable, hs.tblname, String.Join(", ", cols), String.Join(", OLD.", cols), hs._primarykeycolumn._colname)
    End Function
End Module
End Namespace
