' Links a stored document image to an invoice and exposes it through the document-image interface.
' The interface properties shadow the base members, and the image is loaded on demand before it is
' returned. Setting the parent assigns the owning invoice.
Namespace Invoice
    Public Class Inv_Invoice_Image
        Inherits melredor.DD.Invoice.Inv_Invoice_Image
        Implements IDocImageImpl
        Implements IDetailObject(Of Inv_Invoice)
        Public Shadows Property Docimg As Common.C_Document_Image Implements IDocImageImpl.Docimg
            Get
                ' Loads the related image before reading it, so callers never see an unloaded
                ' reference.
                loadDocimg()
                Return MyBase.Docimg
            End Get
            Set(value As Common.C_Document_Image)
                setDocimg(value)
            End Set
        End Property

        Public Shadows Property docimgno As System.Nullable(Of Integer) Implements IDocImageImpl.docimgno
            Get
                Return MyBase.docimgno
            End Get
            Set(value As System.Nullable(Of Integer))
                MyBase.docimgno = value
            End Set
        End Property

        Public Sub setParent(ob As Inv_Invoice) Implements IDetailObject(Of Inv_Invoice).setParent
            Me.setInvoice(ob)
        End Sub

    End Class


End Namespace
