' Ties document images to a sick-leave record: each Emp_Leave_Sick_Image links one sick leave to
' one document image. propEmp_Leave_Sick_Image, keyed by sickleaveno, is the Images list of an
' Emp_Leave_Sick. getDocImages loads the list and asks DDimageSupport for the images behind it.
' saveDocImages gives DDimageSupport this list, as target and as the NewImage supplier, then saves
' it through the owning sick leave's context.
Imports AppCore
Imports System.ComponentModel

Namespace Employee

Public Class Emp_Leave_Sick_Image
    Inherits DD.Employee.Emp_Leave_Sick_Image
    Implements IDetailObject(Of Emp_Leave_Sick)
    Implements IDocImageImpl

    Public Sub setParent(ob As Emp_Leave_Sick) Implements IDetailObject(Of Emp_Leave_Sick).setParent
        setSickleave(ob)
    End Sub

    Public Overloads Property Docimg() As Common.C_Document_Image Implements IDocImageImpl.Docimg
        Get
            ' The referenced document image is loaded on each read before the base value is
            ' returned.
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

Public Class propEmp_Leave_Sick_Image
    Inherits MelreDorDetailBindingList(Of Emp_Leave_Sick, Emp_Leave_Sick_Image)
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport

    Public Sub New(stm As Emp_Leave_Sick)
        MyBase.New("sickleaveno", stm, Nothing)
    End Sub

    Public Function ImageCount() As Integer
        ' Counts through DDimageSupport with a Nothing tag.
        Return DDimageSupport.ImageCountTag(Me, Nothing)
    End Function

    Public Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image) Implements IHasDocImage.getDocImages
        ' Loading first makes the helper see entries already stored for this sick leave.
        Load(Nothing, False)
        Return DDimageSupport.getDocImagesHelper(Of Emp_Leave_Sick_Image)(Me)
    End Function

    Public Sub saveDocImages(dimgs As BindingList(Of Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Emp_Leave_Sick_Image, propEmp_Leave_Sick_Image)(_master._ddx, dimgs, Me, Me)
        ' Runs after the helper, so the entries it added or changed are persisted.
        Save(_master._ddx)
    End Sub

    ''' <summary>
    ''' Each new entry receives the master's context and links to the given image and to the owning
    ''' sick leave.
    ''' </summary>
    Public Function NewImage(img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim image As New Emp_Leave_Sick_Image()
        image._ddx = _master._ddx
        image.setDocimg(img)
        image.setSickleave(_master)
        Return image
    End Function
End Class

End Namespace
