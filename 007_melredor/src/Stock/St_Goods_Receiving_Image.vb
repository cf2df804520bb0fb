' Goods-receiving image row that attaches to its parent goods receiving and exposes its document
' image through IDocImageImpl, loading the image on first read before handing back the value held
' by the base class.
Imports melredor.DD
Namespace Stock
Public Class St_Goods_Receiving_Image
    Inherits DD.Stock.St_Goods_Receiving_Image
    Implements IDetailObject(Of St_Goods_Receiving), IDocImageImpl

    Public Overloads Sub setParent(ob As St_Goods_Receiving) Implements IDetailObject(Of St_Goods_Receiving).setParent
        setGrv(ob)
    End Sub

    Public Overloads Property Docimg As Common.C_Document_Image Implements IDocImageImpl.Docimg
        Get
            loadDocimg(False, False)
            ' The cast reaches the base property; reading Docimg on Me would call this property
            ' again and recurse.
            Return DirectCast(Me, DD.Stock.St_Goods_Receiving_Image).Docimg
        End Get
        Set(value As Common.C_Document_Image)
            setDocimg(value)
        End Set
    End Property

    Public Overloads Property docimgno As Integer? Implements IDocImageImpl.docimgno
        Get
            Return DirectCast(Me, DD.Stock.St_Goods_Receiving_Image).docimgno
        End Get
        Set(value As Integer?)
            DirectCast(Me, DD.Stock.St_Goods_Receiving_Image).docimgno = value
        End Set
    End Property
End Class
End Namespace
