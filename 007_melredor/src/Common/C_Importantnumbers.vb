' Important-number records that own a detail list of document-image link rows, loaded through the
' record's context. getDocImages and saveDocImages pass that list to the DDimageSupport helpers,
' and NewImage builds a new link row for an image. HasImage calls ImageCount, so both reload the
' list before counting. The constructor sets only defaults; Init must follow to fill in the
' editing user and branch.
Imports System.ComponentModel

Namespace Common
Public Class C_Importantnumbers
    Inherits melredor.DD.Common.C_Importantnumbers
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport

    Public WithEvents Images As New MelreDorDetailBindingList(Of C_Importantnumbers, C_Importantnumbers_Images)("importantnumberno", Me, Nothing)

    Public Overridable Function ImageCount() As Integer
        Images.Load(_ddx, False)
        Return Images.Count
    End Function

    Public ReadOnly Property HasImage As Boolean
        Get
            Return ImageCount() > 0
        End Get
    End Property

    Public Function NewImage(img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim idi As New C_Importantnumbers_Images
        idi.importantnumberno = Me.i_no
        ' Set through the base type so the link row stores the image number itself.
        DirectCast(idi, melredor.DD.Common.C_Importantnumbers_Images).docimgno = img.docimgno
        Return idi
    End Function

    Public Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
        Images.Load(_ddx, False)
        Return DDimageSupport.getDocImagesHelper(Of C_Importantnumbers_Images)(Images)
    End Function

    Public Sub saveDocImages(dimgs As BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of C_Importantnumbers_Images, C_Importantnumbers)(_ddx, dimgs, Me.Images, Me)
    End Sub

    Public Sub New()
        editdate = DateTime.Today
        onlymyself = False
    End Sub

    ''' <summary>
    ''' The editing user and the branch both come from the given context, so call this once a
    ''' context is available.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        usereditno = ddx.ActiveUser.empno
        setBranch(ddx.DefaultBranch)
    End Sub
End Class
End Namespace
