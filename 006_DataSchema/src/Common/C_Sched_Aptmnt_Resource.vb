Namespace Common
Public Class C_Sched_Aptmnt_Resource
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_sched_aptmnt_resource")
        With tbl
            .PrimaryKey("appresno", ddTypes.aInteger)
            .Column("appointmentno", ddTypes.aInteger).ForeignKey("c_sched_appointment")
            .Column("resourceno", ddTypes.aInteger).ForeignKey("c_sched_resource")
        End With
        Return tbl
    End Function
End Class
End Namespace
