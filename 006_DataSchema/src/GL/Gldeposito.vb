' Describes gldeposito, keyed by depno. It has an integer bank, a 20-length bankaccno, a depdate,
' empno, useredit and an editdate timestamp, a decimal munte, and integer columns r10 through
' r500.
Namespace GL
Public Class Gldeposito
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gldeposito")
        With tbl
            .PrimaryKey("depno", ddTypes.aInteger)
            .Column("bank", ddTypes.aInteger)
            .Column("bankaccno", ddTypes.aString).Length(20)
            .Column("depdate", ddTypes.aDate)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("munte", ddTypes.aDecimal).Precision(9, 2)
            ' r10, r20, r50, r100, r200 and r500 are integers, so each holds whole numbers only.
            ' munte keeps two decimals at precision 9, up to 9,999,999.99.
            .Column("r10", ddTypes.aInteger)
            .Column("r100", ddTypes.aInteger)
            .Column("r20", ddTypes.aInteger)
            .Column("r200", ddTypes.aInteger)
            .Column("r50", ddTypes.aInteger)
            .Column("r500", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
