' Link rows between an important-number record and a document image, exposing the image through
' IDocImageImpl and letting the detail list attach each row to its parent.
Namespace Common
Public Class C_Importantnumbers_Images
    Inherits melredor.DD.Common.C_Importantnumbers_Images
    Implements IDocImageImpl
    Implements IDetailObject(Of C_Importantnumbers)

    Public Overloads Property Docimg As C_Document_Image Implements IDocImageImpl.Docimg
        Get
            Me.loadDocimg(False, False)
            Return MyBase.Docimg
        End Get
        Set(value As C_Document_Image)
            ' Only the image number is stored, so value must not be Nothing because its number is
            ' read.
            MyBase.docimgno = value.docimgno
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

    Public Sub setParent(ob As C_Importantnumbers) Implements IDetailObject(Of C_Importantnumbers).setParent
        ' The detail list calls this to bind the row to its master record.
        Me.setImportantnumber(ob)
    End Sub
End Class
End Namespace
