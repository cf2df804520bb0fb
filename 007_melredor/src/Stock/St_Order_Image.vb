' Lets a purchase order's attached image be reached through IDocImageImpl and parented to its
' order through IDetailObject. Both properties forward to the base class.
Namespace Stock
Public Class St_Order_Image
    Inherits melredor.DD.Stock.St_Order_Image
    Implements IDocImageImpl, IDetailObject(Of St_Order)

    ''' <summary>
    ''' The getter loads the image before returning it, and the setter goes through setDocimg.
    ''' </summary>
    Public Overloads Property Docimg As Common.C_Document_Image Implements IDocImageImpl.Docimg 'Actually from base class, but defineed here so the binding source can take it.
        Get
            loadDocimg(False, False)
            Return MyBase.Docimg
        End Get
        Set(value As Common.C_Document_Image)
            setDocimg(value)
        End Set
    End Property

    Public Overloads Property docimgno As Integer? Implements IDocImageImpl.docimgno
        Get
            Return MyBase.docimgno
        End Get
        Set(value As Integer?)
            MyBase.docimgno = value
        End Set
    End Property

    Public Sub setParent(ob As St_Order) Implements IDetailObject(Of St_Order).setParent
        setOrder(ob)
    End Sub


End Class
End Namespace
