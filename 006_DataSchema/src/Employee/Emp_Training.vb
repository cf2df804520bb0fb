' Builds emp_training, keyed by trainingno. It has empno and integer courseno, qualificationno,
' statusno and supervisorno, five aDate columns (dateattended, dateassessed, datecertificated,
' datereminder, datum), decimal credits and totalcost, and strings notes and trainer.
Namespace Employee
Public Class Emp_Training
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_training")
        With tbl
            .PrimaryKey("trainingno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("courseno", ddTypes.aInteger)
            ' credits is a decimal at precision 11, scale 2, so a fractional value such as 2.5 is
            ' kept as 2.50 instead of being cut to a whole number.
            .Column("credits", ddTypes.aDecimal).Precision(11, 2)
            .Column("dateassessed", ddTypes.aDate)
            .Column("dateattended", ddTypes.aDate)
            .Column("datecertificated", ddTypes.aDate)
            .Column("datereminder", ddTypes.aDate)
            .Column("datum", ddTypes.aDate)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            ' This schema names its text column notes, with an 80-character limit, where most
            ' schemas here use nota.
            .Column("notes", ddTypes.aString).Length(80)
            .Column("qualificationno", ddTypes.aInteger)
            .Column("serverno", ddTypes.aInteger)
            .Column("statusno", ddTypes.aInteger)
            .Column("supervisorno", ddTypes.aInteger)
            .Column("totalcost", ddTypes.aDecimal).Precision(11, 2)
            .Column("trainer", ddTypes.aString).Length(60)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
