Imports System.ComponentModel

Namespace Common
    ''' <summary>
    ''' "master" object used as part of the import process for attaching document images to other data objects that
    ''' do not maintain their own C_Document_Image_* child tables.
    ''' 
    ''' As of right now, this is only used for import process.
    ''' </summary>
    Public Class C_Document_Image_Unassociated_Master
        Implements IHasDocImage
        Implements IHasDocImageHelperSupport

        ''' <summary>
        ''' Context for all loads and saves; set only in the constructor.
        ''' </summary>
        Private _ddx As MelreDorContext

        Public Sub New(ddx As MelreDorContext)
            _ddx = ddx
        End Sub

        ''' <summary>
        ''' Wraps a document image in a new unassociated row for the save helper.
        ''' </summary>
        Public Function NewImage(img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
            ' Create an unassociated image
            Dim ITM As New C_Document_Image_Unassociated
            ITM.setDocimg(img)
            Return ITM
        End Function

        Public Property Images As MelreDorBindingList(Of C_Document_Image_Unassociated)

        ''' <summary>
        ''' Reloads every unassociated row on each call. Images is assigned only here, and
        ''' saveDocImages passes it on, so call this before saving.
        ''' </summary>
        Public Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
            Images = _ddx.All(Of C_Document_Image_Unassociated)()
            Return DDimageSupport.getDocImagesHelper(Of C_Document_Image_Unassociated)(Images)
        End Function

        Public Sub saveDocImages(dimgs As BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
            DDimageSupport.saveDocImagesHelper(Of C_Document_Image_Unassociated, C_Document_Image_Unassociated_Master)(_ddx, dimgs, Images, Me)
        End Sub
    End Class

    Public Class C_Document_Image_Unassociated
        Inherits melredor.DD.Common.C_Document_Image_Unassociated
        Implements IDocImageImpl

        ''' <summary>
        ''' Warning: Do not use this property except when the parent object is NEW
        ''' </summary>
        Public Shadows Property Docimg As C_Document_Image Implements IDocImageImpl.Docimg
            Get
                Me.loadDocimg(False, False)
                Return MyBase.Docimg
            End Get
            Set(value As C_Document_Image)
                Me.setDocimg(value)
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

        ''' <summary>
        ''' Attach an unassociated image (by converting it to a regular image).
        ''' </summary>
        ''' <param name="target">The object to attach to.</param>
        Public Sub Associate(ddx As MelreDorContext, target As IHasDocImage)
            ' The target's current image list, which the image is appended to.
            Dim dimgs As MelreDorBindingList(Of C_Document_Image) = target.getDocImages()

            ' All steps up to EndSave run inside one save batch.
            ddx.BeginSave(False, False, Nothing, Nothing)
            ' Uses the base Docimg directly, so the shadowed getter's loadDocimg call is not made.
            dimgs.Add(MyBase.Docimg)
            dimgs.Save(ddx)
            target.saveDocImages(dimgs)
            ' Detach the image from this row and save that before removing the row; the image now
            ' sits in the target's list.
            MyBase.docimgno = Nothing
            ddx.Save(Me)
            ddx.Delete(Me)
            ddx.EndSave(False)
        End Sub
    End Class
End Namespace
