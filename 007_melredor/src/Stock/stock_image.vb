' Links a stock item to a document image. The Docimg getter loads the image record on demand
' before returning it, and the setter goes through setDocimg. docimgno forwards to the base
' property and fills the IDocImageImpl member. propStock_Image holds the images of one Stmaster,
' keyed by stockno.
Imports melredor.Common

Namespace Stock
Public Class Stock_Image
    Inherits DD.Stock.Stock_Image
    Implements IDocImageImpl, IDetailObject(Of Stmaster)

    Public Overloads Property Docimg As C_Document_Image Implements IDocImageImpl.Docimg
        Get
            loadDocimg(False, False)
            Return MyBase.Docimg
        End Get
        Set(value As C_Document_Image)
            setDocimg(value)
        End Set
    End Property

    Public Shadows Property docimgno As Integer? Implements IDocImageImpl.docimgno
        Get
            Return MyBase.docimgno
        End Get
        Set(value As Integer?)
            MyBase.docimgno = value
        End Set
    End Property

    Public Sub setParent(ob As Stmaster) Implements IDetailObject(Of Stmaster).setParent
        setStock(ob)
    End Sub
End Class

Public Class propStock_Image
    Inherits MelreDorDetailBindingList(Of Stmaster, Stock_Image)

    Sub New(ByVal stm As Stmaster)
        MyBase.New("stockno", stm, Nothing)
    End Sub

End Class
End Namespace
