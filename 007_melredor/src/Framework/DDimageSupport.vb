Imports System.ComponentModel

''' <summary>
''' Maps a record's image rows (IDocImageImpl: docimgno/Docimg) to and from the list of
''' C_Document_Image records a screen edits.
''' </summary>
Public Module DDimageSupport

    ''' <summary>
    ''' The document images behind the image rows, in row order; rows without an image are skipped.
    ''' </summary>
    Public Function getDocImagesHelper(Of TI As IDocImageImpl)(list As IEnumerable(Of TI)) As MelreDorBindingList(Of Common.C_Document_Image)
        Dim result As New MelreDorBindingList(Of Common.C_Document_Image)
        For Each row In list
            Dim img As Common.C_Document_Image = row.Docimg
            If img IsNot Nothing Then result.Add(img)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Stores the edited images: each image is saved, an image without a row gets one from
    ''' master.NewImage, and rows whose image is no longer in dimgs are deleted.
    ''' </summary>
    Public Sub saveDocImagesHelper(Of TI As {DDbase, IDocImageImpl}, TM As IHasDocImageHelperSupport)(ddx As MelreDorContext, dimgs As BindingList(Of Common.C_Document_Image), list As IList(Of TI), master As TM)
        Dim kept As New HashSet(Of Integer)
        For Each img In dimgs
            ddx.Save(img)
            kept.Add(CInt(img.__primarykey))
            If Not list.Any(Function(r) r.docimgno.HasValue AndAlso r.docimgno.Value = CInt(img.__primarykey)) Then
                Dim row As TI = CType(master.NewImage(img), TI)
                ddx.Save(row)
                list.Add(row)
            End If
        Next
        For Each row In list.ToList
            If Not row.docimgno.HasValue OrElse Not kept.Contains(row.docimgno.Value) Then
                ddx.Delete(row)
                list.Remove(row)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Number of the record's images with the tag; all of them when tag is Nothing.
    ''' </summary>
    Public Function ImageCountTag(ob As IHasDocImage, tag As String) As Integer
        Return getDocImagesByTag(ob, tag).Count
    End Function

    Public Function getDocImagesByTag(ob As IHasDocImage, tag As String) As MelreDorBindingList(Of Common.C_Document_Image)
        Dim result As New MelreDorBindingList(Of Common.C_Document_Image)
        For Each img In ob.getDocImages
            If tag Is Nothing OrElse String.Equals(img.tag, tag, StringComparison.OrdinalIgnoreCase) Then result.Add(img)
        Next
        Return result
    End Function

End Module
