' Builds gl_fin_ratios, keyed by Ratio_No. It has a 20-length Ratio_code, 350-length Description,
' Expr and Nota, a small-integer Industry, a 50-length classification, and aMoney Benchmark and
' Planned_Ratio.
Namespace GL
Public Class Gl_Fin_Ratios
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_fin_ratios")
        With tbl
            ' Unlike the other schemas here, most column names in this one are mixed case.
            .PrimaryKey("Ratio_No", ddTypes.aInteger)
            .Column("Ratio_code", ddTypes.aString).Length(20)
            .Column("Description", ddTypes.aString).Length(350)
            .Column("Expr", ddTypes.aString).Length(350)
            .Column("Industry", ddTypes.aSmallInt)
            .Column("Benchmark", ddTypes.aMoney)
            .Column("classification", ddTypes.aString).Length(50)
            .Column("Planned_Ratio", ddTypes.aMoney)
            .Column("Nota", ddTypes.aString).Length(350)

        End With
        Return tbl
    End Function
End Class
End Namespace
