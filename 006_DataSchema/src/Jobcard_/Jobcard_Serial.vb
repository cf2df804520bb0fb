Namespace Jobcard_
Public Class Jobcard_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("jobcard_serial")
        With tbl
            .PrimaryKey("jobserialno", ddTypes.aInteger)
            .Column("jobcardetailno", ddTypes.aInteger).ForeignKey("jobdetails")
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("serial", ddTypes.aString).Length(50)
        End With
        Return tbl
    End Function
End Class
End Namespace
