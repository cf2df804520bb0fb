' Adapts the generated customer image entity to the document-image and detail-object interfaces,
' so shared code can read its document image and attach it to a customer master.
Namespace Customer
Public Class Db_Image
    Inherits DD.Customer.Db_Image
    Implements IDocImageImpl
    Implements IDetailObject(Of Dbmaster)

    Shadows Property Docimg As Common.C_Document_Image Implements IDocImageImpl.Docimg
        Get
            Me.loadDocimg()
            Return MyBase.Docimg
        End Get
        Set(value As Common.C_Document_Image)
            Me.setDocimg(value)
        End Set
    End Property

    Shadows Property docimgno As Integer? Implements IDocImageImpl.docimgno
        Get
            Return MyBase.docimgno
        End Get
        Set(value As Integer?)
            MyBase.docimgno = value
        End Set
    End Property


    Public Sub setParent(ob As Dbmaster) Implements IDetailObject(Of Dbmaster).setParent
        ' The customer master acts as the parent record.
        Me.setCust(ob)
    End Sub
End Class
End Namespace
