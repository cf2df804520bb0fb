Namespace Customer
Public Class Db_Serviceitem_Template
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_serviceitem_template")
        With tbl
            .PrimaryKey("db_serviceitem_templateno", ddTypes.aInteger)
            .Column("templatename", ddTypes.aString).Length(255)
            .Column("make", ddTypes.aString).Length(50)
            .Column("model", ddTypes.aString).Length(50)
            .Column("regno", ddTypes.aString).Length(50)
            .Column("engineno", ddTypes.aString).Length(50)
            .Column("serieno", ddTypes.aString).Length(50)
            .Column("vinno", ddTypes.aString).Length(50)
            .Column("weight", ddTypes.aDecimal).Precision(11, 4)
            .Column("servicemonth", ddTypes.aString).Length(20)
            .Column("description", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
