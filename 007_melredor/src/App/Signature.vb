' Holds a handwritten signature as strokes of timed points plus signing metadata, stores it as
' JSON either in plain form or with the strokes sealed inside an encrypted field, and draws it
' onto a Graphics surface. A Glyph collects GlyphPoint values as the pen moves, stamping each with
' milliseconds since the stroke began. Calc writes the bounding box of all points into the private
' glyphExtent field. CroppedGlyphs, Render and GetImage each call Calc first, so the box matches
' the current strokes. Render either uses that box to shift and fit the strokes into the target
' size, or scales from the stored width and height.
Imports System.Drawing
Imports AppCore

Namespace App

    Public Class Signature

        ''' <summary>
        ''' One sampled pen position; drawing uses only X and Y, while Pressure and TimeDelta travel
        ''' with the point.
        ''' </summary>
        Public Class GlyphPoint
            Property X As Integer
            Property Y As Integer
            Property Pressure As Integer
            Property TimeDelta As Double

            Sub New()

            End Sub
            Sub New(_x As Integer, _y As Integer)
                X = _x
                Y = _y
            End Sub

            Sub New(ByVal p As Point)
                X = p.X
                Y = p.Y
            End Sub

            Function Point() As Drawing.Point
                Point = New Drawing.Point(X, Y)
            End Function
        End Class

        ''' <summary>
        ''' One continuous stroke; TimeCreated is set on construction and is the zero reference for
        ''' every point's TimeDelta.
        ''' </summary>
        Public Class Glyph
            Property TimeCreated As Date
            Property points As New List(Of GlyphPoint)

            Function DrawingPointArray() As Drawing.Point()
                Dim _l As New List(Of Drawing.Point)
                For Each _p In points
                    _l.Add(_p.Point)
                Next
                Return _l.ToArray
            End Function

            ''' <summary>
            ''' Appends the point and then stamps it, so TimeDelta is the wall-clock milliseconds
            ''' since the Glyph was constructed, e.g. a point added 250 ms after New gets 250.
            ''' </summary>
            Function AddPoint(ByVal p As Drawing.Point) As GlyphPoint
                AddPoint = New GlyphPoint(p)
                points.Add(AddPoint)
                AddPoint.TimeDelta = (Now - TimeCreated).TotalMilliseconds
            End Function

            Public Sub New()
                TimeCreated = Now
            End Sub
        End Class

        ''' <summary>
        ''' Finds the smallest rectangle covering every point of every glyph. Example: points
        ''' (10,20) and (50,20) give X=10, Y=20, Width=40 and Height 0, which is then raised to 1.
        ''' </summary>
        Private Sub Calc()

            ' No glyphs yields a 1x1 box at the origin, so the divisions by Width or Height in
            ' Render stay finite.
            If Me.glyphs.Count = 0 Then
                Me.glyphExtent.X = 0
                Me.glyphExtent.Y = 0
                Me.glyphExtent.Width = 1
                Me.glyphExtent.Height = 1
                Exit Sub
            End If

            Dim x As Integer = Integer.MaxValue
            Dim y As Integer = Integer.MaxValue
            Dim x2 As Integer = Integer.MinValue
            Dim y2 As Integer = Integer.MinValue

            For Each g As Signature.Glyph In Me.glyphs
                For Each p As Signature.GlyphPoint In g.points
                    x = Math.Min(p.X, x)
                    y = Math.Min(p.Y, y)
                    x2 = Math.Max(p.X, x2)
                    y2 = Math.Max(p.Y, y2)
                Next
            Next
            ' Glyphs that exist but hold no points leave the minimum above the maximum; the box
            ' then collapses to the origin.
            If x > x2 Then x = 0 : y = 0 : x2 = 0 : y2 = 0
            glyphExtent.X = x
            glyphExtent.Y = y
            glyphExtent.Width = x2 - x
            glyphExtent.Height = y2 - y

            ' A single point or a perfectly straight horizontal or vertical stroke gives zero
            ' size; forcing 1 keeps the scale division in Render finite.
            If glyphExtent.Width = 0 Then glyphExtent.Width = 1
            If glyphExtent.Height = 0 Then glyphExtent.Height = 1

        End Sub

        ''' <summary>
        ''' Returns new glyphs whose points are shifted by the box origin, so the box's top-left
        ''' lands at (0,0); only X and Y are copied, and the original glyphs stay untouched.
        ''' </summary>
        Private Function CroppedGlyphs(w As Integer, h As Integer) As List(Of Glyph)

            Calc()

            CroppedGlyphs = New List(Of Glyph)
            For Each g As Signature.Glyph In Me.glyphs
                Dim cg As New Glyph
                For Each p As GlyphPoint In g.points
                    cg.points.Add(New GlyphPoint( _
                              p.X - glyphExtent.X _
                            , p.Y - glyphExtent.Y _
                            ))
                Next
                CroppedGlyphs.Add(cg)
            Next

        End Function

        ''' <summary>
        ''' Receives the encrypted JSON of the full signature in SecureStorageString; starts empty.
        ''' </summary>
        Property securedata As String = ""

        Property glyphs As New List(Of Glyph)
        Property signedby As String
        Property signeddatetime As DateTime

        Property machineid As String
        Property signingdeviceid As String
        Property signingdevicename As String
        Property reason As String

        Property documenthash As String
        ''' <summary>
        ''' Original canvas size, used by Render as the source size when not cropping.
        ''' </summary>
        Property width As Integer
        Property height As Integer
        Property maxpressure As Double

        Property omited As Boolean = False

        Function StorageString() As String
            StorageString = UtilClasses2.SerializeJson(Of Signature)(Me)
        End Function

        ''' <summary>
        ''' Works on a JSON round-trip copy so this instance keeps its glyphs. The copy's full JSON,
        ''' strokes included, is encrypted into securedata and then the strokes are cleared, so the
        ''' metadata stays readable and the strokes exist only inside the encrypted part.
        ''' </summary>
        Function SecureStorageString() As String
            Dim s = Signature.FromStorageString(Me.StorageString)
            s.securedata = Utils.EncryptUsingSIPublicKey(s.StorageString)
            s.glyphs.Clear()
            Return s.StorageString
        End Function


        Public Shared Function FromStorageString(s As String) As Signature
            FromStorageString = _
                UtilClasses2.DeSerializeJson(Of Signature)(s)
        End Function

        ''' <summary>
        ''' Reverses SecureStorageString: the outer JSON only supplies securedata, which is
        ''' decrypted with the private key and parsed as the complete signature with its strokes.
        ''' </summary>
        Public Shared Function FromSecureStorageString(s As String, priv As Encryption.Asymmetric.PrivateKey) As Signature
            Dim sfp As Signature = _
                UtilClasses2.DeSerializeJson(Of Signature)(s)
            Dim s2 As String = _
                                Utils.DecryptUsingSIPrivateKey(sfp.securedata, priv)
            Return Signature.FromStorageString(s2)
        End Function


        Sub Render(g As Graphics _
                          , w As Integer _
                          , h As Integer _
                          , crop As Boolean _
                          , scale As Boolean _
                        )

            Try

                Calc()

                Dim _90 As Single = 0.7
                ' Converts 0.7 mm to device pixels using 25.4 mm per inch; at 96 DPI that is about
                ' 2.65 px, used as both stroke width and margin.
                Dim ptwopx As Single = (_90 / 25.4) * g.DpiX

                Dim _g As List(Of Glyph)
                Dim _scale As Decimal = 1

                If crop Then
                    _g = CroppedGlyphs(w, h)

                    If scale Then
                        ' Example: a 200x100 box drawn into 250x150 gives 250/220 ≈ 1.136 and
                        ' 150/110 ≈ 1.364; taking the smaller keeps both axes inside with about
                        ' 10% spare and preserves the aspect ratio.
                        Dim scaleX As Decimal = _
                                New Decimal(w / (Me.glyphExtent.Width * 1.1))
                        Dim scaleY As Decimal = _
                                New Decimal(h / (Me.glyphExtent.Height * 1.1))
                        _scale = Math.Min(scaleX, scaleY)
                        g.ScaleTransform(_scale, _scale)
                    End If
                    ' Dividing by the scale makes the offset come out as ptwopx device pixels
                    ' after scaling, so strokes on the box edge are not clipped by the pen width.
                    g.TranslateTransform(ptwopx / _scale, ptwopx / _scale)

                Else
                    _g = glyphs
                    If scale Then
                        Dim scaleX As Decimal = _
                                New Decimal(w / (Me.width + 1.1))
                        Dim scaleY As Decimal = _
                                New Decimal(h / (Me.height + 1.1))
                        _scale = Math.Min(scaleX, scaleY)
                        g.ScaleTransform(_scale, _scale)
                    End If

                End If

                Dim brushc = Brushes.Black
                ' Pen width is divided by the scale too, so the line stays ptwopx pixels wide at
                ' any zoom.
                Dim pen = New Pen(brushc, ptwopx / _scale)
                pen.StartCap = pen.EndCap
                pen.LineJoin = Drawing.Drawing2D.LineJoin.Round
                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality


                ' An empty stroke draws nothing, a single point draws a small filled dot, and two
                ' or more points draw a cardinal spline with tension 0.7.
                For Each gy As Glyph In _g

                    If gy.points.Count = 0 Then
                    ElseIf gy.points.Count = 1 Then
                        g.FillEllipse(brushc, New Rectangle(gy.points(0).Point, New Drawing.Size(_90 / _scale, _90 / _scale)))
                    ElseIf gy.points.Count > 1 Then
                        g.DrawCurve(pen, gy.DrawingPointArray, 0.7)
                    End If
                Next

                ' Resetting leaves the caller's Graphics untransformed after drawing.
                g.ResetTransform()
                pen.Dispose()


            Catch ex As Exception
                ' Any failure, even after only some transforms were applied, resets them and
                ' writes the exception message centred in the w by h area in place of the
                ' signature.
                g.ResetTransform()
                Dim sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                g.DrawString(ex.Message, _
                             Drawing.SystemFonts.DefaultFont, _
                             Drawing.Brushes.DarkRed, _
                             New Drawing.Rectangle(0, 0, w, h), sf)
                sf.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Renders a 250x150 bitmap, cropped and scaled to fit; the returned image belongs to the
        ''' caller to dispose.
        ''' </summary>
        Function GetImage() As Drawing.Image
            Calc()

            Dim iw = 250
            Dim ih = 150

            GetImage = New Bitmap(iw, ih)
            Using g As Graphics = Graphics.FromImage(GetImage)
                Me.Render(g, GetImage.Width, GetImage.Height, True, True)
            End Using

        End Function


        ''' <summary>
        ''' Bounding box from the latest Calc call, shared by CroppedGlyphs and Render; after Calc
        ''' its Width and Height are at least 1.
        ''' </summary>
        Dim glyphExtent As New Drawing.Rectangle

    End Class

End Namespace
