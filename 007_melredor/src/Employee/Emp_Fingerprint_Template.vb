' Adds two shared template-type tag strings and two shared loaders to the fingerprint template
' record; both loaders read through the context passed in.
Namespace Employee

Public Class Emp_Fingerprint_Template
    Inherits DD.Employee.Emp_Fingerprint_Template

    Public Shared ReadOnly template_type_digitalpersona_xml As String = "dp_xml"
    Public Shared ReadOnly template_type_zkteco_v1 As String = "zkt_v1"

    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of Emp_Fingerprint_Template)
        Return ddx.All(Of Emp_Fingerprint_Template)()
    End Function

    Public Shared Function AllForEmployee(ddx As MelreDorContext, empno As Integer) As MelreDorBindingList(Of Emp_Fingerprint_Template)
        ' Matches rows whose employeeno column equals empno, named as the member of an anonymous
        ' object.
        Return ddx.AllWhere(Of Emp_Fingerprint_Template)(New With {.employeeno = empno})
    End Function


End Class
End Namespace
