' Links document images to a leave record: each Emp_Leave_Image points at one leave and one
' document image. propEmp_Leave_Image, keyed by leaveno, is the list an Emp_Leave exposes as
' Images. Reads load the list and let DDimageSupport turn it into document images. Saves hand this
' list to DDimageSupport, both as the target and as the IHasDocImageHelperSupport supplying
' NewImage, and then persist the list.
Imports AppCore
Imports System.ComponentModel

Namespace Employee

Public Class Emp_Leave_Image
    Inherits DD.Employee.Emp_Leave_Image
    Implements IDetailObject(Of Emp_Leave)
    Implements IDocImageImpl

    Public Sub setParent(ob As Emp_Leave) Implements IDetailObject(Of Emp_Leave).setParent
        setLeave(ob)
    End Sub

    Public Overloads Property Docimg() As Common.C_Document_Image Implements IDocImageImpl.Docimg
        Get
            ' Loads the linked document image before each read of Docimg.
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

Public Class propEmp_Leave_Image
    Inherits MelreDorDetailBindingList(Of Emp_Leave, Emp_Leave_Image)
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport

    Public Sub New(stm As Emp_Leave)
        MyBase.New("leaveno", stm, Nothing)
    End Sub

    Public Function ImageCount() As Integer
        Return DDimageSupport.ImageCountTag(Me, Nothing)
    End Function

    Public Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image) Implements IHasDocImage.getDocImages
        ' The list is loaded before the helper reads it, so images already stored for the leave
        ' are included.
        Load(Nothing, False)
        Return DDimageSupport.getDocImagesHelper(Of Emp_Leave_Image)(Me)
    End Function

    Public Sub saveDocImages(dimgs As BindingList(Of Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Emp_Leave_Image, propEmp_Leave_Image)(_master._ddx, dimgs, Me, Me)
        ' Save follows the helper so that its changes to the list are written in the same call,
        ' through the owning leave's context.
        Save(_master._ddx)
    End Sub

    ''' <summary>
    ''' A new entry takes the owning leave's context and is tied to both the given image and that
    ''' leave before it is returned.
    ''' </summary>
    Public Function NewImage(img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim image As New Emp_Leave_Image()
        image._ddx = _master._ddx
        image.setDocimg(img)
        image.setLeave(_master)
        Return image
    End Function
End Class

End Namespace
