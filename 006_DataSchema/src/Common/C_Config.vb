Namespace Common
Public Class C_Config
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_config")
        With tbl
            .PrimaryKey("ckey", ddTypes.aString).Length(255)
            .Column("cvalue", ddTypes.aString).Length(4000)
            .Column("glaccno", ddTypes.aInteger).ForeignKey("glaccount")
        End With
        Return tbl
    End Function
End Class
End Namespace
