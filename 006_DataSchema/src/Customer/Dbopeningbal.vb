' Describes dbopeningbal, keyed by obdetailno, with an integer custno and seven aMoney columns:
' currentamt plus days30 through days180plus. These columns take no Precision call, unlike the
' aDecimal columns in other schemas.
Namespace Customer
Public Class Dbopeningbal
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbopeningbal")
        With tbl
            .PrimaryKey("obdetailno", ddTypes.aInteger)
            .Column("currentamt", ddTypes.aMoney)
            .Column("custno", ddTypes.aInteger)
            .Column("days120", ddTypes.aMoney)
            .Column("days150", ddTypes.aMoney)
            .Column("days180plus", ddTypes.aMoney)
            .Column("days30", ddTypes.aMoney)
            .Column("days60", ddTypes.aMoney)
            .Column("days90", ddTypes.aMoney)
        End With
        Return tbl
    End Function
End Class
End Namespace
