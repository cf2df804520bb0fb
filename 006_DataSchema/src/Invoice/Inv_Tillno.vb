Namespace Invoice
Public Class Inv_Tillno
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_tillno")
        With tbl
            .PrimaryKey("tillno", ddTypes.aInteger)
            .Column("float_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("inuse", ddTypes.aBoolean)
            .Column("machineno", ddTypes.aInteger).ForeignKey("c_computerclients")
            .Column("till_description", ddTypes.aString).Length(30)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
