' Lets generic master-detail and document-image code handle an employee image record. setParent
' ties the record to its employee, and the Docimg getter loads the referenced document image
' before returning it. propEmp_Image holds an employee's images, keyed by employeeno.
Namespace Employee

Public Class Emp_Image
    Inherits DD.Employee.Emp_Image
    Implements IDetailObject(Of Employees)
    Implements IDocImageImpl

    Public Sub setParent(ob As Employees) Implements IDetailObject(Of Employees).setParent
        setEmployee(ob)
    End Sub

    Public Overloads Property Docimg() As Common.C_Document_Image Implements IDocImageImpl.Docimg
        Get
            ' Loaded on every read, so callers going through IDocImageImpl need not load the image
            ' first.
            loadDocimg(False, False)
            Return MyBase.Docimg
        End Get
        Set(value As Common.C_Document_Image)
            setDocimg(value)
        End Set
    End Property
    Public Overloads Property docimgno() As Integer? Implements IDocImageImpl.docimgno
        Get
            Return MyBase.docimgno
        End Get
        Set(value As Integer?)
            MyBase.docimgno = value
        End Set
    End Property
End Class

Public Class propEmp_Image
    Inherits MelreDorDetailBindingList(Of Employees, Emp_Image)

    Public Sub New(stm As Employees)
        MyBase.New("employeeno", stm, Nothing)
    End Sub
End Class

End Namespace
