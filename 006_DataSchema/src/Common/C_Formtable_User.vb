Namespace Common
Public Class C_Formtable_User
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_formtable_user")
        With tbl
            .PrimaryKey("form_user_no", ddTypes.aInteger)
            .Column("formno", ddTypes.aInteger).ForeignKey("c_formtable", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("userno", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
