Namespace History
''' <summary>
''' Copy of each c_audit_trail row deleted, stamped with c_modified by a trigger.
''' </summary>
Public Class Hs_Del_C_Audit_Trail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("hs_del_c_audit_trail")
        With tbl
            .PrimaryKey("auditno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("status", ddTypes.aString).Length(255)
            .Column("c_modified", ddTypes.aDateTime)
        End With
        Return tbl.Trigger(HsDel.Trigger(tbl, "c_audit_trail"))
    End Function
End Class
End Namespace
