''' <summary>
''' Seeds GL_FIN_RATIOS with eight financial ratios, numbered 1 to 8, running one shared UPDATE OR
''' INSERT statement through the ddSync's RunSQL once per Row. Row property names match the
''' statement's @ parameters one for one. Among the numeric fields only industry is nullable, so it
''' is sent as Nothing, while benchmark and planned_ratio are plain Decimals and are always sent as
''' 0. The expr values are passed as plain text and nothing here evaluates them. Only ROCE and ROSF
''' have an expr, and only ROSF carries a nota. Four rows leave classification Nothing and the other
''' four use Profitability.
''' </summary>
Friend Class CommonDatabaseData_GL_FIN_RATIOS_ZA

    Private Class Row
        Property ratio_no As Integer
        Property ratio_code As String
        Property description As String
        Property expr As String
        Property industry As Short?
        Property benchmark As Decimal
        Property classification As String
        Property planned_ratio As Decimal
        Property nota As String
    End Class

    Public Shared Sub Import(bdx As ddSync)
        Dim sql As String = "UPDATE OR INSERT INTO GL_FIN_RATIOS ( ratio_no,ratio_code,description,expr,industry,benchmark,classification,planned_ratio,nota ) VALUES ( @ratio_no,@ratio_code,@description,@expr,@industry,@benchmark,@classification,@planned_ratio,@nota )"
        Dim r = New Row()

        r.ratio_no = 1
        r.ratio_code = "NPM"
        r.description = "Net profit margin"
        r.expr = Nothing
        r.industry = Nothing
        r.benchmark = 0
        r.classification = "Profitability"
        r.planned_ratio = 0
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.ratio_no = 2
        r.ratio_code = "NPE"
        r.description = "Net profit per employee"
        r.expr = Nothing
        r.industry = Nothing
        r.benchmark = 0
        r.classification = Nothing
        r.planned_ratio = 0
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.ratio_no = 3
        r.ratio_code = "TU_SM"
        r.description = "Turnover per square meter"
        r.expr = Nothing
        r.industry = Nothing
        r.benchmark = 0
        r.classification = Nothing
        r.planned_ratio = 0
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.ratio_no = 4
        r.ratio_code = "GP_SM"
        r.description = "Gross profit per square meter"
        r.expr = Nothing
        r.industry = Nothing
        r.benchmark = 0
        r.classification = Nothing
        r.planned_ratio = 0
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.ratio_no = 5
        r.ratio_code = "ROCE"
        r.description = "Return on capital employed"
        r.expr = "ROCE= (Net profit before interest and taxation)/(Shhare capital+ Long term Loans) *100"
        r.industry = Nothing
        r.benchmark = 0
        r.classification = "Profitability"
        r.planned_ratio = 0
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.ratio_no = 6
        r.ratio_code = "GPM"
        r.description = "Gross profit margin"
        r.expr = Nothing
        r.industry = Nothing
        r.benchmark = 0
        r.classification = "Profitability"
        r.planned_ratio = 0
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.ratio_no = 7
        r.ratio_code = "ROSF"
        r.description = "Return on ordinary shareholders' funds"
        r.expr = "ROSF=(Net profit after taxation and preference dividend)/(Ordinary share capital plus reserves) * 100"
        r.industry = Nothing
        r.benchmark = 0
        r.classification = "Profitability"
        r.planned_ratio = 0
        r.nota = "This figure represents the amount of profit that is left for the owners."
        bdx.RunSQL(sql, r)
        r = New Row()
        r.ratio_no = 8
        r.ratio_code = "Acid"
        r.description = "The acid-test or quick ratio is a variation of the current ratio that divides current assets by current liabilities to arri"
        r.expr = Nothing
        r.industry = Nothing
        r.benchmark = 0
        r.classification = Nothing
        r.planned_ratio = 0
        r.nota = Nothing
        bdx.RunSQL(sql, r)
    End Sub
End Class
