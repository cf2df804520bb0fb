' Links a service item to a document image through IDocImageImpl and IDetailObject. The Docimg
' getter loads the related image before returning it. docimgno simply passes through to the base
' value so the interface can reach it.
Namespace Customer
Public Class Db_Serviceitem_Image : Inherits DD.Customer.Db_Serviceitem_Image
    Implements IDocImageImpl
    Implements IDetailObject(Of Db_Serviceitems)

    Public Overloads Property Docimg As Common.C_Document_Image Implements IDocImageImpl.Docimg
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

    Public Sub setParent(ob As Db_Serviceitems) Implements IDetailObject(Of Db_Serviceitems).setParent
        setServiceitem(ob)
    End Sub
End Class
End Namespace
