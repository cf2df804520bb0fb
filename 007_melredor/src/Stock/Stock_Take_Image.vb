' Ties a stock take image to its take and exposes its document image through IDocImageImpl. The
' Docimg getter loads the linked image before returning it, and the setter goes through setDocimg;
' docimgno passes straight to the base value.
Namespace Stock
Public Class Stock_Take_Image
    Inherits DD.Stock.Stock_Take_Image
    Implements IDetailObject(Of Stock_Take)
    Implements IDocImageImpl

    Public Sub setParent(ob As Stock_Take) Implements IDetailObject(Of Stock_Take).setParent
        setTake(ob)
    End Sub

    Public Shadows Property Docimg As Common.C_Document_Image Implements IDocImageImpl.Docimg
        Get
            Me.loadDocimg()
            Return MyBase.Docimg
        End Get
        Set(ByVal v As Common.C_Document_Image)
            Me.setDocimg(v)
        End Set
    End Property

    Public Shadows Property docimgno As Integer? Implements IDocImageImpl.docimgno
        Get
            Return MyBase.docimgno
        End Get
        Set(ByVal v As Integer?)
            MyBase.docimgno = v
        End Set
    End Property
End Class
End Namespace
