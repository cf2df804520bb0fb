' Builds the dbforecastopportunities table description: schema() creates a ddTable by name, adds
' forecastno as the integer primary key, then adds each remaining column with its type, string
' length or decimal precision, and returns the table to the caller of IDataDictionary.schema.
Namespace Customer
Public Class Dbforecastopportunities
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbforecastopportunities")
        With tbl
            .PrimaryKey("forecastno", ddTypes.aInteger)
            ' The With block calls Precision on the column object that Column returns, so it has
            ' the same effect as chaining .Precision directly, as other schema files do; precision
            ' 12, scale 2 allows up to 9,999,999,999.99 in SQL DECIMAL terms.
            With .Column("amount", ddTypes.aDecimal)
                .Precision(12, 2)
            End With
            .Column("assigned", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            With .Column("commitamount", ddTypes.aDecimal)
                .Precision(12, 2)
            End With
            ' custno is the only column in these schema files given a foreign key; it points at
            ' dbmaster with the Normal delete action and the Update update action.
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster", ForeignKey_Delete_Action.Normal, ForeignKey_Update_Action.Update)
            .Column("datecommited", ddTypes.aDate)
            .Column("datestarted", ddTypes.aDate)
            .Column("leadno", ddTypes.aInteger)
            .Column("nextstep", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aText)
            .Column("opportunity", ddTypes.aString).Length(150)
            .Column("pipelineno", ddTypes.aInteger)
            With .Column("probability", ddTypes.aDecimal)
                ' Precision 5, scale 2 caps probability at 999.99 in SQL DECIMAL terms.
                .Precision(5, 2)
            End With
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
            With .Column("weightedamount", ddTypes.aDecimal)
                .Precision(12, 2)
            End With
        End With
        Return tbl
    End Function
End Class
End Namespace
