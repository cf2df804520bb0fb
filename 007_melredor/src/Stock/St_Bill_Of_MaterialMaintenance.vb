' Runs a maintenance task that deletes bill of material rows whose stock item is not flagged as
' BoM.
Imports melredor.DD
Imports ServiceStack
Imports System.Xml.Linq

Namespace Stock

Public Class St_Bill_Of_MaterialMaintenance
    Inherits MaintenanceBase
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "BoM Maintenance"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)

        ReportProgress(0, "Cleanup old BoM for non BoM items")
        ' The left join gives a BoM with no matching stock row a null bom, so that BoM is deleted
        ' too.
        Dim x = <sql>
select bomno from ST_BILL_OF_MATERIAL 
left join stmaster on (ST_BILL_OF_MATERIAL.STOCKNO = stmaster.STOCKNO)
where bom = 0 or bom is null
                                      </sql>
        Dim ds = ddx.getSQLvalues(x.Value)
        For Each r In ds
            ddx.runSQL("DELETE FROM ST_BILL_OF_MATERIAL WHERE BOMNO = @bomno", New With {.bomno = r("bomno")})
        Next

    End Sub

End Class

End Namespace
