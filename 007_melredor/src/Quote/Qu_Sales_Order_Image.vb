' Wraps the generated sales-order image record so that it serves as a document image attached to a
' sales order. Docimg loads the linked image on read, and setParent links the record to its order.
Imports MelreDorBase
Imports melredor.Common
Imports melredor.DD
Imports DDbase
Namespace Quote
Public Class Qu_Sales_Order_Image
    Inherits DD.Quote.Qu_Sales_Order_Image
    Implements IDocImageImpl
    Implements IDetailObject(Of Qu_Sales_Order)

    Public Shadows Property Docimg As C_Document_Image Implements IDocImageImpl.Docimg
        Get
            ' The linked image is loaded on demand, so readers never see an unloaded reference.
            loadDocimg()
            Return MyBase.Docimg
        End Get
        Set(ByVal value As C_Document_Image)
            setDocimg(value)
        End Set
    End Property


    Public Sub setParent(ob As Qu_Sales_Order) Implements IDetailObject(Of Qu_Sales_Order).setParent
        setSalesorder(ob)
    End Sub

    ''' <summary>
    ''' Passes straight through to the base value so the number can be exposed through
    ''' IDocImageImpl.
    ''' </summary>
    Public Shadows Property docimgno As Integer? Implements IDocImageImpl.docimgno
        Get
            Return MyBase.docimgno
        End Get
        Set(value As Integer?)
            MyBase.docimgno = value
        End Set
    End Property
End Class
End Namespace
