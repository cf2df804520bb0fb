' Holds an encoded image, or any file that fails to decode, as a byte array with a type extension,
' and offers GDI+ routines to load, re-encode, resize, threshold and hash it. Images enter through
' fromFile, fromClipboard or fromImage, which pick a storage format and fill bits, type and
' is_image. DocImage and DocImageThumb then decode bits lazily and cache the result. The Do
' methods run a processing pipeline on DocImage, write the re-encoded output back into bits and
' type, and clear both caches so the next read decodes the new data. Several helpers return either
' their input unchanged or a new image, so callers compare references before disposing anything.
Imports System.Drawing
Imports melredor.Common
Imports System.Drawing.Imaging
Imports AppCore
Imports csharpworkarounds
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml.Linq
Imports System.Drawing.Text
Imports System.IO

Namespace Common

    ''' <summary>
    ''' Extends the base document with image handling; bits, type, name, description and is_image
    ''' are not declared here and come from the base class.
    ''' </summary>
    Public Class C_Document_Image
        Inherits DD.Common.C_Document_Image

        ''' <summary>
        ''' Writes the stored bytes unchanged to fn, creating or truncating the file, and returns
        ''' the same path.
        ''' </summary>
        Public Function writeToFile(fn As String) As String
            Dim fsPic As New FileStream(fn, FileMode.Create, FileAccess.Write)
            fsPic.Write(bits, 0, bits.Length)
            fsPic.Close()

            Return fn
        End Function

#Region "Image Management & Resize"


        ''' <summary>
        ''' Finds the codec whose FormatID equals the format's Guid by scanning the installed
        ''' decoder list, and returns Nothing when none matches.
        ''' </summary>
        Private Shared Function GetEncoder(ByVal format As System.Drawing.Imaging.ImageFormat) As System.Drawing.Imaging.ImageCodecInfo
            Dim codecs() As System.Drawing.Imaging.ImageCodecInfo = System.Drawing.Imaging.ImageCodecInfo.GetImageDecoders()
            Dim codec As System.Drawing.Imaging.ImageCodecInfo
            For Each codec In codecs
                If codec.FormatID = format.Guid Then
                    Return codec
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Re-encodes img as JPEG at the given quality, on the GDI+ 0 to 100 scale, and decodes the
        ''' result back from memory. An image already read from JPEG data is returned as the same
        ''' instance with quality ignored, so callers must not assume a new object.
        ''' </summary>
        Public Shared Function ConvertToJpg(ByVal img As Image, ByVal quality As Long) As Image
            If img.RawFormat.Equals(ImageFormat.Jpeg) Then Return img

            Dim ep = New EncoderParameters(1)
            ep.Param(0) = New EncoderParameter(Imaging.Encoder.Quality, quality)

            Dim resultImage As Image

            Dim ms As IO.MemoryStream = New IO.MemoryStream
            img.Save(ms, GetEncoder(ImageFormat.Jpeg), ep)
            ' Rewinds so Image.FromStream reads from the first byte; the stream stays open because
            ' a GDI+ image loaded from a stream needs it for as long as the image lives.
            ms.Position = 0
            resultImage = Image.FromStream(ms)

            Return resultImage
        End Function

        ''' <summary>
        ''' Same pattern as ConvertToJpg but for PNG, with no encoder parameters since PNG is
        ''' lossless; an image already read from PNG data comes back as the same instance.
        ''' </summary>
        Public Shared Function ConvertToPng(ByVal img As Image) As Image
            If img.RawFormat.Equals(ImageFormat.Png) Then Return img

            Dim resultImage As Image

            Dim ms As IO.MemoryStream = New IO.MemoryStream
            img.Save(ms, ImageFormat.Png)
            ms.Position = 0
            resultImage = Image.FromStream(ms)

            Return resultImage
        End Function

        ''' <summary>
        ''' Encodes img both as JPEG at default quality and as PNG, then decodes whichever stream is
        ''' shorter. On a tie the PNG wins, because JPEG is chosen only when the PNG is strictly
        ''' larger; a 40 KB PNG against a 55 KB JPEG returns the PNG-backed image.
        ''' </summary>
        Public Shared Function ConvertToSmallestJpgOrPng(ByVal img As Image) As Image

            Dim msPng = New IO.MemoryStream
            Dim msJpg = New IO.MemoryStream

            img.Save(msJpg, ImageFormat.Jpeg)
            img.Save(msPng, ImageFormat.Png)

            If msPng.Length > msJpg.Length Then
                msJpg.Position = 0
                Return Image.FromStream(msJpg)
            Else
                msPng.Position = 0
                Return Image.FromStream(msPng)
            End If

        End Function


        ''' <summary>
        ''' Instance shortcut that scales the cached DocImage to fit the given box; the result may
        ''' be DocImage itself, so it must not be disposed blindly.
        ''' </summary>
        Public Function GetResizedProportional(ByVal width As Integer, ByVal height As Integer) As Image

            Return GetResizedProportional(Me.DocImage, width, height)

        End Function

        ''' <summary>
        ''' Stretches DocImage to exactly width by height, ignoring aspect ratio, with high-quality
        ''' bicubic interpolation. When the size already matches, the cached DocImage itself is
        ''' returned rather than a copy.
        ''' </summary>
        Public Function GetResizedExact(ByVal width As Integer, ByVal height As Integer) As Image

            Dim originalImage As Image = DocImage

            If width = originalImage.Width And height = originalImage.Height Then Return originalImage

            Dim resultBitmap = New System.Drawing.Bitmap(width, height)

            Dim gr = Graphics.FromImage(resultBitmap)
            gr.SmoothingMode = SmoothingMode.HighQuality
            gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gr.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            ' Drawing the whole source rectangle into the whole target rectangle is what performs
            ' the scaling.
            gr.DrawImage(originalImage, New Rectangle(0, 0, width, height),
             New Rectangle(0, 0, originalImage.Width, originalImage.Height), GraphicsUnit.Pixel)
            gr.Dispose()
            Return resultBitmap
        End Function

        ''' <summary>
        ''' Scales originalImage down to fit one dimension of the target, never up. The axis comes
        ''' from the target alone: the width ratio when width &gt; height, otherwise the height
        ''' ratio, and the other side follows and may exceed its target. A 4000x3000 image with
        ''' target 800x600 gets ratio 800/4000 = 0.2 and becomes 800x600; with target 1000x1500 the
        ''' ratio 1500/3000 = 0.5 gives 2000x1500.
        ''' </summary>
        Public Shared Function GetResizedProportional(ByRef originalImage As Image,
                                          ByVal width As Integer, ByVal height As Integer) As Image

            ' An exact size match returns the same instance; every other call, even one that keeps
            ' the original size, returns a new bitmap.
            If width = originalImage.Width And height = originalImage.Height Then Return originalImage

            Dim ratio As Double

            If width > height Then
                ratio = CDbl(width) / CDbl(originalImage.Width)
            Else
                ratio = CDbl(height) / CDbl(originalImage.Height)
            End If

            ' A ratio of 1 or more would enlarge, so the original dimensions are kept instead; the
            ' Double products are rounded when assigned back to the Integer parameters.
            If ratio < 1 Then
                width = originalImage.Width * ratio
                height = originalImage.Height * ratio
            Else
                width = originalImage.Width
                height = originalImage.Height
            End If

            ' Keeps a very thin image from reaching a zero side, which Bitmap rejects; 3000x2
            ' scaled by 0.2 gives a height of 0.4, rounded to 0 and raised to 1.
            width = System.Math.Max(1, width)
            height = System.Math.Max(1, height)

            Dim resultBitmap = New System.Drawing.Bitmap(width, height)

            Dim gr = Graphics.FromImage(resultBitmap)
            gr.SmoothingMode = SmoothingMode.HighQuality
            gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gr.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            gr.DrawImage(originalImage, New Rectangle(0, 0, width, height),
             New Rectangle(0, 0, originalImage.Width, originalImage.Height), GraphicsUnit.Pixel)
            gr.Dispose()
            Return resultBitmap
        End Function

        ''' <summary>
        ''' Saves DocImage to fn as JPEG at quality 80 after fitting it into width by height,
        ''' 800x600 by default. The resized copy is disposed afterwards, except when the resize
        ''' returned DocImage itself, which is the shared cache.
        ''' </summary>
        Public Function writeToFileJpg(fn As String, Optional width As Integer = 800, Optional height As Integer = 600) As String

            'Need to resize

            Dim img As Drawing.Image = GetResizedProportional(DocImage, width, height)

            Dim myEncoderParameters As EncoderParameters
            myEncoderParameters = New EncoderParameters(1)
            myEncoderParameters.Param(0) =
                New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 80L)
            img.Save(fn, GetEncoder(ImageFormat.Jpeg), myEncoderParameters)
            If img IsNot DocImage Then img.Dispose()

            Return fn
        End Function


        ''' <summary>
        ''' Returns a new bitmap in which every channel becomes 0.3*R + 0.59*G + 0.11*B, drawn
        ''' through a ColorMatrix. The weights add up to 1, so white stays white, and the alpha row
        ''' passes alpha through. A pure red pixel (255,0,0) becomes about 76 in all three channels.
        ''' </summary>
        Public Shared Function MakeGrayscale(original As Bitmap) As Bitmap

            'make an empty bitmap the same size as original
            Dim newBitmap As New Bitmap(original.Width, original.Height)

            'get a graphics object from the new image
            Dim g As Graphics = Graphics.FromImage(newBitmap)

            'create the grayscale ColorMatrix
            Dim colorMatrix As ColorMatrix = New ColorMatrix(New Single()() _
            {
               New Single() {0.3F, 0.3F, 0.3F, 0, 0},
               New Single() {0.59F, 0.59F, 0.59F, 0, 0},
               New Single() {0.11F, 0.11F, 0.11F, 0, 0},
               New Single() {0, 0, 0, 1, 0},
               New Single() {0, 0, 0, 0, 1}
            })

            'create some image attributes
            Dim attributes As New ImageAttributes()

            'set the color matrix attribute
            attributes.SetColorMatrix(colorMatrix)

            'draw the original image on the new image
            'using the grayscale color matrix
            g.DrawImage(original,
                        New Rectangle(0, 0, original.Width, original.Height), 0, 0,
                        original.Width, original.Height, GraphicsUnit.Pixel, attributes)

            'dispose the Graphics object
            g.Dispose()

            Return newBitmap
        End Function

        ''' <summary>
        ''' Cleans up a scanned page by pushing light pixels to white and dark pixels to black while
        ''' leaving mid-tones as they are, working on a 24-bit copy so the input is not changed. In
        ''' ScannedDocumentOptimizedHQ it runs after MakeGrayscale, where R, G and B are equal, so
        ''' brightness is simply the value divided by 255.
        ''' </summary>
        Public Shared Function AutoDoc(OriginalImage As Bitmap) As Bitmap

            Dim processedImage As Bitmap

            Dim red As Byte
            Dim green As Byte
            Dim blue As Byte

            Dim width1 As Integer = OriginalImage.Width
            Dim height As Integer = OriginalImage.Height

            ' Cloning into Format24bppRgb fixes the layout at three bytes per pixel, which the
            ' offset arithmetic below relies on whatever the source format was.
            processedImage = OriginalImage.Clone(New Rectangle(0, 0, width1, height), Imaging.PixelFormat.Format24bppRgb)

            Dim data As BitmapData = processedImage.LockBits(New Rectangle(0, 0, width1, height),
                                                             ImageLockMode.ReadWrite,
                                                             Imaging.PixelFormat.Format24bppRgb)
            ' Each row is padded by GDI+ to a multiple of four bytes, so Stride rather than width
            ' times 3 sizes the buffer and steps between rows.
            Dim buffer() As Byte = New Byte(Math.Abs(data.Stride) * height - 1) {}
            Dim scan0 As IntPtr = data.Scan0

            Dim bytesPerPixel As Integer = 3

            ' All pixel data is copied out once, edited in managed memory and copied back before
            ' UnlockBits; editing buffer alone changes nothing in the bitmap.
            Marshal.Copy(scan0, buffer, 0, buffer.Length)

            Dim imageColor As Color
            Dim compareColor As Color
            Dim x As Integer
            Dim y As Integer
            Dim pixelLocation As Integer

            For y = 0 To height - 1
                For x = 0 To width1 - 1

                    pixelLocation = data.Stride * y + x * bytesPerPixel

                    ' 24bpp data is stored in blue, green, red order, so byte 0 of a pixel is
                    ' blue.
                    blue = buffer(pixelLocation + 0)
                    green = buffer(pixelLocation + 1)
                    red = buffer(pixelLocation + 2)

                    compareColor = Color.FromArgb(red, green, blue)

                    imageColor = compareColor

                    ' GetBrightness is the HSL lightness, (max+min)/2 scaled to 0 to 1. A gray of
                    ' 200 gives 0.78 and turns white, 100 gives 0.39 and turns black, and 150
                    ' gives 0.59 and is kept.
                    If compareColor.GetBrightness > 0.75 Then
                        imageColor = Color.White
                    ElseIf compareColor.GetBrightness < 0.5 Then
                        imageColor = Color.Black
                    End If

                    buffer(pixelLocation + 0) = imageColor.B
                    buffer(pixelLocation + 1) = imageColor.G
                    buffer(pixelLocation + 2) = imageColor.R

                Next x
            Next y

            ' Writes the edited pixels back; this has to happen before UnlockBits, after which
            ' Scan0 no longer points at the pixel data.
            Marshal.Copy(buffer, 0, scan0, buffer.Length)

            processedImage.UnlockBits(data)

            Return processedImage


        End Function

        ''' <summary>
        ''' Same locked-buffer loop as AutoDoc, but with a single cut at brightness 0.65, so every
        ''' pixel ends up pure black or pure white. A gray of 170 gives 0.67 and turns white, 160
        ''' gives 0.63 and turns black, and saturated red (255,0,0) gives (255+0)/2/255 = 0.5 and
        ''' turns black.
        ''' </summary>
        Public Shared Function MakeBlackWhite(OriginalImage As Bitmap) As Bitmap

            Dim processedImage As Bitmap

            Dim red As Byte
            Dim green As Byte
            Dim blue As Byte


            Dim width1 As Integer = OriginalImage.Width
            Dim height As Integer = OriginalImage.Height

            processedImage = OriginalImage.Clone(New Rectangle(0, 0, width1, height), Imaging.PixelFormat.Format24bppRgb)

            Dim data As BitmapData = processedImage.LockBits(New Rectangle(0, 0, width1, height),
                                                             ImageLockMode.ReadWrite,
                                                             Imaging.PixelFormat.Format24bppRgb)
            Dim buffer() As Byte = New Byte(Math.Abs(data.Stride) * height - 1) {}
            Dim scan0 As IntPtr = data.Scan0

            Dim bytesPerPixel As Integer = 3

            Marshal.Copy(scan0, buffer, 0, buffer.Length)

            Dim imageColor As Color
            Dim compareColor As Color
            Dim x As Integer
            Dim y As Integer
            Dim pixelLocation As Integer

            For y = 0 To height - 1
                For x = 0 To width1 - 1

                    pixelLocation = data.Stride * y + x * bytesPerPixel

                    blue = buffer(pixelLocation + 0)
                    green = buffer(pixelLocation + 1)
                    red = buffer(pixelLocation + 2)

                    compareColor = Color.FromArgb(red, green, blue)

                    imageColor = compareColor

                    If compareColor.GetBrightness > 0.65 Then
                        imageColor = Color.White
                    Else
                        imageColor = Color.Black
                    End If

                    buffer(pixelLocation + 0) = imageColor.B
                    buffer(pixelLocation + 1) = imageColor.G
                    buffer(pixelLocation + 2) = imageColor.R

                Next x
            Next y

            Marshal.Copy(buffer, 0, scan0, buffer.Length)

            processedImage.UnlockBits(data)

            Return processedImage

        End Function


        ''' <summary>
        ''' Applies a contrast change given as a percentage, reading and writing one pixel at a time
        ''' with GetPixel and SetPixel. The percentage becomes the factor ((100 + Value) / 100)
        ''' squared, which moves each channel away from or toward the midpoint 0.5. Value 20 gives
        ''' 1.44, and a channel of 200 maps to ((0.784 - 0.5) * 1.44 + 0.5) * 255, about 232; Value
        ''' -100 gives factor 0 and turns every pixel mid gray.
        ''' </summary>
        Public Shared Function AdjustContrast(OriginalImage As Bitmap, Value As Single) As Bitmap

            Dim BitmapA As Bitmap = New Bitmap(OriginalImage.Width, OriginalImage.Height)
            Value = (100.0F + Value) / 100.0F
            Value *= Value


            ' Clamps a channel into minval..maxval. The Single results are rounded to Integer when
            ' passed in, and with factors above 1 they often fall outside 0..255, which
            ' Color.FromArgb would reject.
            Dim keepRGB = Function(cvalue As Integer, maxval As Integer, minval As Integer)
                              If cvalue > maxval Then Return maxval
                              If cvalue < minval Then Return minval
                              Return cvalue
                          End Function

            For i As Integer = 0 To BitmapA.Width - 1
                For j As Integer = 0 To BitmapA.Height - 1
                    Dim pixel As Color = OriginalImage.GetPixel(i, j)
                    Dim pR As Single = pixel.R / 255.0F
                    Dim pG As Single = pixel.G / 255.0F
                    Dim pB As Single = pixel.B / 255.0F

                    pR = ((pR - 0.5F) * Value + 0.5F) * 255.0F
                    pG = ((pG - 0.5F) * Value + 0.5F) * 255.0F
                    pB = ((pB - 0.5F) * Value + 0.5F) * 255.0F

                    ' The three-argument FromArgb makes the pixel fully opaque, so any
                    ' transparency of the original is not carried over.
                    Dim newColor As Color = Color.FromArgb(
                        keepRGB(pR, 255, 0),
                        keepRGB(pG, 255, 0),
                        keepRGB(pB, 255, 0))
                    BitmapA.SetPixel(i, j, newColor)
                Next
            Next

            Return BitmapA

        End Function

        ''' <summary>
        ''' Replaces the stored image with the HQ scanned-document version; because
        ''' ScannedDocumentOptimizedHQ reloads its result from PNG data, fromImage stores it as PNG
        ''' and type becomes png.
        ''' </summary>
        Public Sub DoScannedDocumentOptimizedHQ()
            If Not is_image Then Return

            Dim img = fromImage(Me.ScannedDocumentOptimizedHQ, Nothing)

            type = img.type
            bits = img.bits

            ' Both caches are cleared so DocImage and DocImageThumb decode the new bits on next
            ' access instead of returning the old picture.
            _DocImage = Nothing
            _DocImageThumb = Nothing
        End Sub

        ''' <summary>
        ''' Shrinks the stored image through DocumentOptimizedSafe with no explicit target, which
        ''' aims one KB below the current size, then stores the result in the format fromImage picks
        ''' for it. The bitmap is disposed once its bytes have been taken.
        ''' </summary>
        Public Sub DoDocumentOptimizedSafe(Optional width As Integer = 1000, Optional height As Integer = 1500)
            If Not is_image Then Return

            Dim bm = Me.DocumentOptimizedSafe(width, height)

            Dim img = fromImage(bm, Nothing)
            bm.Dispose()

            type = img.type
            bits = img.bits

            _DocImage = Nothing
            _DocImageThumb = Nothing
        End Sub
        ''' <summary>
        ''' Same as DoDocumentOptimizedSafe but with an explicit size target in KB; a target of 0
        ''' still means one KB below the current size.
        ''' </summary>
        Public Sub DoDocumentOptimize(width As Integer, height As Integer, targetsizeKb As Integer)
            If Not is_image Then Return

            Dim img = fromImage(Me.DocumentOptimizedSafe(width, height, targetsizeKb), Nothing)

            type = img.type
            bits = img.bits

            _DocImage = Nothing
            _DocImageThumb = Nothing
        End Sub
        ''' <summary>
        ''' Stores DocImage fitted into width by height. A newly created bitmap has no file format,
        ''' so fromImage falls back to PNG; only an unchanged DocImage returned by an exact size
        ''' match keeps its own format.
        ''' </summary>
        Public Sub DoResize(width As Integer, height As Integer)
            If Not is_image Then Return


            Dim img = fromImage(Me.GetResizedProportional(width, height), Nothing)

            type = img.type
            bits = img.bits

            _DocImage = Nothing
            _DocImageThumb = Nothing
        End Sub

        ''' <summary>
        ''' Replaces the stored image with the 1-bit CCITT4 version. Since that result is reloaded
        ''' from TIFF data, type becomes the first extension the TIFF codec lists, tif.
        ''' </summary>
        Public Sub DoScannedDocumentOptimizedLQ()
            If Not is_image Then Return

            Dim img = fromImage(Me.ScannedDocumentOptimizedLQ, Nothing)

            type = img.type
            bits = img.bits

            _DocImage = Nothing
            _DocImageThumb = Nothing
        End Sub

        ''' <summary>
        ''' Builds a compact grayscale version of a scanned page: grayscale, then AutoDoc
        ''' thresholding, then a fit into 1000x1500, then a 4-bit indexed copy, encoded as PNG and
        ''' decoded back.
        ''' </summary>
        Public Function ScannedDocumentOptimizedHQ() As Image
            Dim targetWidth As Integer = 1000
            Dim targetHeight As Integer = 1500

            Dim bm As Drawing.Bitmap = CType(Me.DocImage, Drawing.Bitmap)

            Dim grayBm As Drawing.Bitmap = MakeGrayscale(bm)
            bm = AutoDoc(grayBm)
            grayBm.Dispose()
            Dim autoBm As Drawing.Bitmap = bm
            bm = GetResizedProportional(bm, targetWidth, targetHeight)
            ' The AutoDoc result is disposed here only when the resize made a new bitmap;
            ' otherwise it is itself the resized bitmap and is disposed after the indexed clone.
            If bm IsNot autoBm Then autoBm.Dispose()
            Dim resizedBm As Drawing.Bitmap = bm
            ' Format4bppIndexed reduces the page to a 16-entry palette, which keeps the PNG small.
            bm = bm.Clone(New Rectangle(0, 0, bm.Width, bm.Height), PixelFormat.Format4bppIndexed)
            resizedBm.Dispose()

            Dim ms As New MemoryStream
            bm.Save(ms, ImageFormat.Png)
            bm.Dispose()
            ms.Flush()
            ms.Seek(0, System.IO.SeekOrigin.Begin)

            ' The stream is not disposed because the returned Bitmap reads from it for its whole
            ' lifetime.
            bm = New Bitmap(ms)

            Return bm


        End Function
        ''' <summary>
        ''' Re-encodes DocImage pass after pass until the encoded size is at most targetsizeKb or
        ''' the box would fall below 150 pixels on a side. PNG sources stay PNG, so only resizing
        ''' can shrink them. Everything else is saved as JPEG, with quality dropping by 5 per pass
        ''' from 100 down to a floor of 70.
        ''' </summary>
        Public Function DocumentOptimizedSafe(Optional width As Integer = 1000, Optional height As Integer = 1500,
                                              Optional targetsizeKb As Integer = 0) As Image


            Dim bm As Bitmap = CType(Me.DocImage, Bitmap)

            Dim size As Integer = Integer.MaxValue
            Dim quality As Long = 100

            Dim ms As MemoryStream = Nothing

            ' size starts at the stored size rounded to whole KB. If it is already at or below an
            ' explicit target, no pass runs, ms stays Nothing and the cached DocImage itself is
            ' returned.
            size = Me.SizeInKb
            If targetsizeKb = 0 Then
                targetsizeKb = Me.SizeInKb - 1
            End If

            Dim forcePng As Boolean = False

            Dim itype As String = ImageTypeFromImage(bm)

            If itype = "png" Then
                forcePng = True

            End If

            Do While size > targetsizeKb

                ' The box only applies when both sides exceed it, so an image already narrower or
                ' shorter than the box is re-encoded at its current size. The previous bitmap is
                ' disposed unless it is the cached DocImage.
                If bm.Width > width And bm.Height > height Then
                    Dim newbm As Image = GetResizedProportional(bm, width, height)
                    If bm IsNot _DocImage Then bm.Dispose()
                    bm = newbm
                End If

                ms = New MemoryStream

                If forcePng Then
                    bm.Save(ms, ImageFormat.Png)
                Else
                    Dim encoderParams As New EncoderParameters(1)
                    encoderParams.Param(0) = New EncoderParameter(Encoder.Quality, quality)
                    bm.Save(ms, GetEncoder(ImageFormat.Jpeg), encoderParams)
                End If

                ' Length / 1024 is a Double rounded on assignment; 150,000 bytes gives 146.48 and
                ' size 146.
                size = (ms.Length / 1024)
                ' The qualities actually used are 100, 95, 90, 85, 80, 75, 70, then 70 for every
                ' later pass.
                If quality > 70 Then
                    quality -= 5
                End If

                ' The box shrinks to 75% per pass and goes through Utils.RoundDownTo with 32, so
                ' the next pass resizes only if the image still exceeds the smaller box.
                width = Utils.RoundDownTo(width * 0.75, 32)
                height = Utils.RoundDownTo(height * 0.75, 32)

                ' Stops once either side of the box drops below 150, even if the size target was
                ' not reached; the last encoding is then used.
                If width < 150 OrElse height < 150 Then Exit Do
            Loop

            ' The result is the last encoded stream decoded again, so the returned bitmap reports
            ' JPEG or PNG as its raw format and fromImage stores it that way. The stream stays
            ' open for the bitmap.
            If Not ms Is Nothing Then
                ms.Flush()
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                If bm IsNot _DocImage Then bm.Dispose()
                bm = New Bitmap(ms)
            End If


            Return bm


        End Function

        ''' <summary>
        ''' Formats best to use on fromImage as this is a b/w document. 
        ''' </summary>
        ''' <param name="fn"></param>
        ''' <returns></returns>
        Public Function writeToFile_ScannedDocumentOptimizedHQ(fn As String) As String
            ' Saves the HQ result as PNG at fn, the same format it was reduced through.
            Dim img As Image = Me.ScannedDocumentOptimizedHQ

            img.Save(fn, ImageFormat.Png)

            Return fn
        End Function

        ''' <summary>
        ''' Builds the smallest form of a scanned page: MakeBlackWhite, then a fit into 1000x1500,
        ''' then a 1-bit indexed copy, then a TIFF with CCITT Group 4 compression, decoded back from
        ''' memory.
        ''' </summary>
        Public Function ScannedDocumentOptimizedLQ() As Image
            Dim targetWidth As Integer = 1000
            Dim targetHeight As Integer = 1500

            Dim bm As Drawing.Bitmap = CType(Me.DocImage, Drawing.Bitmap)

            bm = MakeBlackWhite(bm)
            bm = GetResizedProportional(bm, targetWidth, targetHeight)
            ' The 1-bit format is needed because the TIFF encoder applies CCITT4 compression only
            ' to bilevel images.
            bm = bm.Clone(New Rectangle(0, 0, bm.Width, bm.Height), PixelFormat.Format1bppIndexed)

            Dim ms As New MemoryStream

            Dim myEncoderParameters As New EncoderParameters(1)
            myEncoderParameters.Param(0) = New EncoderParameter(Encoder.Compression, Fix(EncoderValue.CompressionCCITT4))

            bm.Save(ms, GetEncoder(ImageFormat.Tiff), myEncoderParameters)
            ms.Flush()
            ms.Seek(0, System.IO.SeekOrigin.Begin)

            bm = New Bitmap(ms)

            Return bm


        End Function

        ''' <summary>
        ''' Formats best to use on fromImage as this is a b/w document. 
        ''' </summary>
        ''' <param name="fn"></param>
        ''' <returns></returns>
        Public Function writeToFile_ScannedDocumentOptimizedLQ(fn As String) As String
            ' Saves the LQ result at fn; no encoder parameters are passed, so the TIFF encoder's
            ' defaults apply to the file.
            Dim img As Image = Me.ScannedDocumentOptimizedLQ

            img.Save(fn, ImageFormat.Tiff)

            Return fn
        End Function

        ''' <summary>
        ''' Hashes the JPEG written by writeToFileJpg at the given box and quality 80, not the
        ''' stored bits, so the result depends on the resize and encoder output. The temp file made
        ''' by GetTempFileName is overwritten by the save, and a failed delete is ignored so the
        ''' hash is still returned.
        ''' </summary>
        Public Function hashMD5JpgResized(Optional width As Integer = 800, Optional height As Integer = 600) As String
            Dim fn As String = My.Computer.FileSystem.GetTempFileName
            writeToFileJpg(fn, width, height)
            Dim hash As String = AppCore.Utils.MD5CalcFile(fn)

            Try
                File.Delete(fn)
            Catch ex As Exception

            End Try

            Return hash
        End Function
        ''' <summary>
        ''' Same as hashMD5JpgResized, using writeToFileJpg's default 800x600 box.
        ''' </summary>
        Public Function hashMD5Jpg() As String
            Dim fn As String = My.Computer.FileSystem.GetTempFileName
            writeToFileJpg(fn)
            Dim hash As String = AppCore.Utils.MD5CalcFile(fn)

            Try
                File.Delete(fn)
            Catch ex As Exception

            End Try

            Return hash
        End Function

        Public ReadOnly Property Filename() As String
            Get
                ' Name and type are joined before Utils.Name2Filename processes them, so name scan
                ' and type png start out as scan.png.
                Return Utils.Name2Filename($"{Me.name}.{Me.type}")
            End Get

        End Property

        Public Overridable Function writeToTempFile() As String

            ' A random name in the temp folder is used, so no empty placeholder file is created;
            ' the data goes to that path with the type appended.
            Dim fn As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "." & type
            writeToFile(fn)

            Return fn

        End Function

        ''' <summary>
        ''' Temp JPEG counterpart of writeToTempFile, written through writeToFileJpg with its
        ''' default 800x600 box; the file is left in place for the caller.
        ''' </summary>
        Public Overridable Function writeToTempFileJpg() As String

            Dim fn As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & ".jpg"
            writeToFileJpg(fn)

            Return fn

        End Function


#End Region

        ''' <summary>
        ''' Builds an image document from the Windows Forms clipboard by encoding the picture as
        ''' both PNG and JPEG and keeping the shorter byte array; on equal length JPEG is kept. name
        ''' and description are set to empty strings.
        ''' </summary>
        Public Shared Function fromClipboard() As Common.C_Document_Image

            If Not Clipboard.ContainsImage Then Throw New InvalidBizException("Not Image on Clipboard")

            Dim img = Clipboard.GetImage

            Dim bitsTyp As String
            Dim bitsCont As Byte()

            Dim msPng = New MemoryStream
            Dim msJpg = New MemoryStream

            img.Save(msPng, ImageFormat.Png)
            img.Save(msJpg, ImageFormat.Jpeg)


            If msPng.Length < msJpg.Length Then
                bitsCont = msPng.ToArray
                bitsTyp = "png"
            Else
                bitsTyp = "jpg"
                bitsCont = msJpg.ToArray
            End If


            Dim res As New Common.C_Document_Image
            res.name = ""
            res.description = ""
            res.bits = bitsCont
            res.type = bitsTyp
            res.is_image = True


            Return res

        End Function

#Region "bitmap - image"

        ''' <summary>
        ''' Finds the decoder for the format the image was read from. A bitmap created in memory
        ''' reports MemoryBmp, which has no decoder, so for it this returns Nothing.
        ''' </summary>
        Private Shared Function ImageCodec(img As Bitmap) As ImageCodecInfo
            For Each codec In ImageCodecInfo.GetImageDecoders()
                If img.RawFormat.Guid = codec.FormatID Then
                    Return codec
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Same decoder lookup, keyed by an ImageFormat instead of an image's raw format.
        ''' </summary>
        Private Shared Function ImageCodec(imgF As ImageFormat) As ImageCodecInfo
            For Each codec In ImageCodecInfo.GetImageDecoders()
                If imgF.Guid = codec.FormatID Then
                    Return codec
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Maps a codec back to its ImageFormat by Guid, defaulting to PNG both when codec is
        ''' Nothing and when no listed format matches, so the caller gets a format in every case.
        ''' </summary>
        Private Shared Function ImageFormatForCodec(codec As ImageCodecInfo) As ImageFormat

            If codec Is Nothing Then Return ImageFormat.Png

            Dim allFormats As New List(Of ImageFormat)
            allFormats.Add(ImageFormat.Bmp)
            allFormats.Add(ImageFormat.Emf)
            allFormats.Add(ImageFormat.Exif)
            allFormats.Add(ImageFormat.Gif)
            allFormats.Add(ImageFormat.Icon)
            allFormats.Add(ImageFormat.Jpeg)
            allFormats.Add(ImageFormat.MemoryBmp)
            allFormats.Add(ImageFormat.Png)
            allFormats.Add(ImageFormat.Tiff)
            allFormats.Add(ImageFormat.Wmf)

            For Each format As ImageFormat In allFormats
                If codec.FormatID = format.Guid Then
                    Return format
                End If
            Next

            Return ImageFormat.Png

        End Function

        ''' <summary>
        ''' Copies name, description, bits, type and is_image into a new instance; the decoded-image
        ''' caches are not copied, so the copy decodes its own DocImage on first use.
        ''' </summary>
        Public Shared Function fromDocImg(source As Common.C_Document_Image) As Common.C_Document_Image

            Dim res As New Common.C_Document_Image
            res.name = source.name
            res.description = source.description
            res.bits = source.bits
            res.type = source.type
            res.is_image = source.is_image

            Return res
        End Function

        ''' <summary>
        ''' Derives the type string the same way fromImage does: the first pattern of the codec's
        ''' FilenameExtension, without the dot, lower-cased. A JPEG codec list starting with *.JPG
        ''' gives jpg, and an in-memory bitmap falls back to PNG and gives png.
        ''' </summary>
        Public Shared Function ImageTypeFromImage(ByVal img As Image) As String
            Dim imgCodec As ImageCodecInfo = ImageCodec(img)
            Dim imgFormat As ImageFormat = ImageFormatForCodec(imgCodec)
            If imgCodec Is Nothing Then
                imgCodec = ImageCodec(imgFormat)
            End If

            ' Split keeps the first pattern, Path.GetExtension reduces *.JPG to .JPG, and then the
            ' dot is removed.
            Dim t As String = imgCodec.FilenameExtension
            t = Split(t, ";")(0)
            t = Path.GetExtension(t)
            t = t.Replace(".", "")
            t = t.ToLower

            Return t

        End Function

        ''' <summary>
        ''' Encodes img into a new image document. The storage format is the one the image was read
        ''' from, or PNG when it was created in memory or the format is unknown, and type is the
        ''' matching extension. The image is re-encoded with that format's default settings, so a
        ''' JPEG source is compressed again.
        ''' </summary>
        Public Shared Function fromImage(ByRef img As Image, name As String) As Common.C_Document_Image

            Dim imgCodec As ImageCodecInfo = ImageCodec(img)
            Dim imgFormat As ImageFormat = ImageFormatForCodec(imgCodec)
            If imgCodec Is Nothing Then
                imgCodec = ImageCodec(imgFormat)
            End If

            Dim t As String = imgCodec.FilenameExtension
            t = Split(t, ";")(0)
            t = Path.GetExtension(t)
            t = t.Replace(".", "")
            t = t.ToLower

            Dim res As New Common.C_Document_Image

            Dim bytes As Byte()
            Dim ms As New MemoryStream
            Try
                img.Save(ms, imgFormat)
            Catch ex As Exception
                Throw
            End Try
            bytes = ms.ToArray
            ms.Close()
            ms.Dispose()

            res.name = name
            res.bits = bytes
            res.type = t
            res.is_image = True

            Return res
        End Function

        ''' <summary>
        ''' Decodes a WebP file by running dwebp.exe from the application folder with its output
        ''' sent to a temp file, then reads that file back and deletes it. Returns Nothing when the
        ''' tool is missing or exits with a non-zero code; delete failures are ignored.
        ''' </summary>
        Private Shared Function ConvertFileFromWebPToByteArray(ByVal fn As String) As Byte()

            Dim ToolPath As String = Path.Combine(My.Application.Info.DirectoryPath, "dwebp.exe")
            If Not File.Exists(ToolPath) Then Return Nothing ' Or handle  exception

            Dim tmpPath As String
            Try
                ' GetTempFileName creates an empty file at the path; the fallback only builds a
                ' name from Utils.UUID and creates nothing.
                tmpPath = Path.GetTempFileName()
            Catch ex As IOException ' sometimes exception thrown for specific path / user                
                tmpPath = Path.Combine(Path.GetTempPath(), String.Format("{0}.tmp", Utils.UUID))
            End Try

            Dim WebPConverter As New Process
            With WebPConverter.StartInfo
                .FileName = ToolPath
                ' The XML literal holds the quotes around both paths without escaping, and .Value
                ' yields the plain text with its two placeholders.
                .Arguments = String.Format(<a>"{0}" -o "{1}"</a>.Value, fn, tmpPath)
                .CreateNoWindow = True
                .ErrorDialog = True
                .RedirectStandardOutput = True
                .RedirectStandardError = True
                .UseShellExecute = False
            End With
            WebPConverter.Start()
            ' Waits for the tool to finish before its exit code and output file are read.
            WebPConverter.WaitForExit()
            Dim exitCode As Integer = WebPConverter.ExitCode
            WebPConverter.Dispose()
            If Not (exitCode = 0) Then
                Try
                    File.Delete(tmpPath)
                Catch ex As Exception
                End Try
                Return Nothing
            End If

            Dim bytesConverted = Utils.getByteArrayFromFile(tmpPath)
            Try
                File.Delete(tmpPath)
            Catch ex As Exception
            End Try

            Return bytesConverted

        End Function


        ''' <summary>
        ''' Loads a file as an image document stored in its decoded format when its bytes decode.
        ''' Otherwise WebP data is converted through dwebp and the smaller of JPEG and PNG is kept.
        ''' Failing that, the raw bytes are stored as a non-image document. Any exception in the
        ''' first attempt, including one from fromImage, leads to these fallbacks.
        ''' </summary>
        Public Shared Function fromFile(fn As String) As Common.C_Document_Image

            Dim bytes = Utils.getByteArrayFromFile(fn)
            Dim bm As Image
            Try
                bm = Utils.ImageFromByteArray(bytes)
                Dim img = fromImage(bm, Path.GetFileNameWithoutExtension(fn))
                bm.Dispose()
                Return img
            Catch ex As Exception
                If FileTypeDetector.isWebP(bytes) Then 'web p File
                    Dim bytesJpg = ConvertFileFromWebPToByteArray(fn)
                    If bytesJpg IsNot Nothing Then
                        Try
                            bm = Utils.ImageFromByteArray(bytesJpg)
                            Dim imgS = ConvertToSmallestJpgOrPng(bm)
                            Dim img = fromImage(imgS, Path.GetFileNameWithoutExtension(fn))
                            bm.Dispose()
                            Return img
                        Catch
                            'just Fall through to original
                        End Try
                    End If
                End If

                Dim res As New Common.C_Document_Image
                res.name = Path.GetFileNameWithoutExtension(fn)
                res.description = res.name
                res.bits = bytes
                ' Type comes from the extension, so Report.PDF gives pdf, while description
                ' repeats the name.
                res.type = Path.GetExtension(fn).ToLower.Replace(".", "")
                res.is_image = False
                Return res
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Hashes the stored bits themselves, unlike hashMD5Jpg, and turns the digest into a string
        ''' with Utils.ByteArrayToString.
        ''' </summary>
        Public Function hashMD5() As String
            Using c As New MD5CryptoServiceProvider()
                Dim ps As Byte() = c.ComputeHash(bits)
                Return Utils.ByteArrayToString(ps)
            End Using
        End Function

        ''' <summary>
        ''' SHA-1 counterpart of hashMD5 over the same raw bits.
        ''' </summary>
        Public Function hashSHA1() As String
            Using c As New SHA1Managed()
                Dim ps As Byte() = c.ComputeHash(bits)
                Return Utils.ByteArrayToString(ps)
            End Using
        End Function

        ''' <summary>
        ''' True only if bits fully decode as an image; the decoded copy is disposed at once, so
        ''' each read pays for a full decode.
        ''' </summary>
        Public ReadOnly Property IsBitsImage As Boolean
            Get
                Try
                    Dim bm As Image = Utils.ImageFromByteArray(bits)
                    bm.Dispose()
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property
        Private _DocImage As Image = Nothing

        ''' <summary>
        ''' Decodes bits on first access and caches the image; later reads return the same instance
        ''' until a Do method clears the cache. Callers must not dispose it, which is why the resize
        ''' paths compare against DocImage before disposing, and undecodable data yields the error
        ''' resource image instead.
        ''' </summary>
        Public ReadOnly Property DocImage() As Image
            Get
                If _DocImage Is Nothing Then
                    Try
                        _DocImage = Utils.ImageFromByteArray(bits)
                    Catch ex As ArgumentException
                        'Note: A generic out of memory exception occurs if the format of the image is invallid
                        _DocImage = My.Resources._error
                    End Try
                End If
                Return _DocImage
            End Get
        End Property

        Private _DocImageThumb As Image = Nothing
        ''' <summary>
        ''' Builds a thumbnail fitting 200 pixels from a separate decode of bits. With a square box
        ''' the height ratio is always used, so a 4000x3000 image gets ratio 200/3000 and a 267x200
        ''' thumbnail, and images under 200 pixels high keep their size.
        ''' </summary>
        Public ReadOnly Property DocImageThumb() As Image
            Get
                If _DocImageThumb Is Nothing Then
                    Try
                        Dim thumbSource As Image = Utils.ImageFromByteArray(bits)
                        _DocImageThumb = GetResizedProportional(thumbSource, 200, 200)
                        ' The temporary decode is kept when the resize returned it unchanged,
                        ' which happens for an image of exactly 200x200.
                        If _DocImageThumb IsNot thumbSource Then thumbSource.Dispose()
                    Catch ex As ArgumentException
                        'Note: A generic out of memory exception occurs if the format of the image is invallid
                        _DocImageThumb = My.Resources._error
                    End Try


                End If
                Return _DocImageThumb
            End Get
        End Property

        ''' <summary>
        ''' Size of the stored bytes in KB as a fraction, so 1536 bytes gives 1.5;
        ''' DocumentOptimizedSafe compares its encoded sizes against this value.
        ''' </summary>
        Public ReadOnly Property SizeInKb As Decimal
            Get
                Return Me.bits.Length / 1024
            End Get
        End Property


    End Class


End Namespace
