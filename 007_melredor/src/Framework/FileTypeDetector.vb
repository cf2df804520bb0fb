''' <summary>
''' Recognises file types by their first bytes.
''' </summary>
Public Module FileTypeDetector

    ''' <summary>
    ''' A WebP file is a RIFF container whose form type, at bytes 8-11, is "WEBP".
    ''' </summary>
    Public Function isWebP(bytes As Byte()) As Boolean
        If bytes Is Nothing OrElse bytes.Length < 12 Then Return False
        Return System.Text.Encoding.ASCII.GetString(bytes, 0, 4) = "RIFF" AndAlso System.Text.Encoding.ASCII.GetString(bytes, 8, 4) = "WEBP"
    End Function

End Module
