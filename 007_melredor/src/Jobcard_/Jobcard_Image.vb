' Exposes a jobcard image record through IDocImageImpl and ties it to its parent jobcard. The
' Docimg getter loads the related document image before returning it, and setParent passes the
' jobcard on to setJobcard.
Namespace Jobcard_
Public Class Jobcard_Image
    Inherits DD.Jobcard_.Jobcard_Image
    Implements IDocImageImpl, IDetailObject(Of Jobcard)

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
    Public Sub setParent(ob As Jobcard) Implements IDetailObject(Of Jobcard).setParent
        setJobcard(ob)
    End Sub
End Class
End Namespace
