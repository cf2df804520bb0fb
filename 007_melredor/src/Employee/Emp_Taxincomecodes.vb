' Finds a tax income code by its code and creates it on first use, with shared helpers that each
' ask for one fixed code. forCode trims and lower-cases the code, queries sarsincomecodeno
' case-insensitively, and either returns the first match or saves and returns a new row. The
' description given is stored only when the row is created.
Namespace Employee
    Public Class Emp_Taxincomecodes
        Inherits DD.Employee.Emp_Taxincomecodes

        Public Shared Function forCode(ddx As MelreDorContext, code As String, description As String) As Emp_Taxincomecodes
            ' A created row stores the trimmed, lower-cased code; a null code throws here.
            code = code.Trim().ToLowerInvariant()
            Dim dbx = New MelreDorQuery(Of Emp_Taxincomecodes)(ddx)
            dbx.addWhereStringInsensitive("sarsincomecodeno", code)
            dbx.Run()
            ' When several rows match, the first one the query returns is used and its existing
            ' description is kept.
            If dbx.List.Count = 0 Then
                Dim newob = New Emp_Taxincomecodes()
                newob.sarsincomecodeno = code
                newob.description = description
                ddx.Save(newob)
                Return newob
            Else
                Return dbx.List(0)
            End If
        End Function

        Public Shared Function PensionCode(ddx As MelreDorContext) As Emp_Taxincomecodes
            Return Emp_Taxincomecodes.forCode(ddx, "4001", "Pension")
        End Function

        Public Shared Function MedicalAidCode(ddx As MelreDorContext) As Emp_Taxincomecodes
            Return Emp_Taxincomecodes.forCode(ddx, "4005", "Medical Aid")
        End Function

        Public Shared Function PAYE(ddx As MelreDorContext) As Emp_Taxincomecodes
            Return Emp_Taxincomecodes.forCode(ddx, "4102", "PAYE")
        End Function

        Public Shared Function UIF(ddx As MelreDorContext) As Emp_Taxincomecodes
            Return Emp_Taxincomecodes.forCode(ddx, "4141", "UIF")
        End Function

        Public Shared Function SDL_Employer(ddx As MelreDorContext) As Emp_Taxincomecodes
            Return Emp_Taxincomecodes.forCode(ddx, "4142", "Employer SDL contribution")
        End Function

        Public Shared Function NormalSalary(ddx As MelreDorContext) As Emp_Taxincomecodes
            Return Emp_Taxincomecodes.forCode(ddx, "3601", "Salary")
        End Function

        Public Shared Function SDLContribution(ddx As MelreDorContext) As Emp_Taxincomecodes
            ' Shares code 4142 with SDL_Employer, so both return the same row, whose description
            ' comes from whichever helper created it first.
            Return Emp_Taxincomecodes.forCode(ddx, "4142", "EMPLOYER SKILLS DEVELOPMENT LEVY (SDL) CONTRIBUTION")
        End Function

        Public Shared Function GeneralFringeBenefit(ddx As MelreDorContext) As Emp_Taxincomecodes
            Return Emp_Taxincomecodes.forCode(ddx, "3801", "GENERAL FRINGE BENEFITS - TAXABLE")
        End Function
    End Class
End Namespace
