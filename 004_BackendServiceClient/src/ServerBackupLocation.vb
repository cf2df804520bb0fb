''' <summary>
''' Describes one backup destination folder with image, compression and newest-only flags; Copy
''' returns a new instance holding the same four values.
''' </summary>
Public Class ServerBackupLocation
    Public Property Path As String
    Public Property WithImages As Boolean = True
    Public Property Compress As Boolean = True
    Public Property NewestOnly As Boolean = False

    Function Copy() As ServerBackupLocation
        Dim nv As New ServerBackupLocation
        nv.Path = Path
        nv.WithImages = WithImages
        nv.Compress = Compress
        nv.NewestOnly = NewestOnly
        Return nv
    End Function
End Class
