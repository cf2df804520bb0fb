Namespace Supplier
Public Class Cr_Recon_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("cr_recon_detail")
        With tbl
            .PrimaryKey("cr_recon_detailno", ddTypes.aInteger)
            .Column("crdetailno", ddTypes.aInteger).ForeignKey("crdetail")
            .Column("crrekonno", ddTypes.aInteger).ForeignKey("crrecondescriptions")
            .Column("cr_reconno", ddTypes.aInteger).ForeignKey("cr_recon", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
