''' <summary>
''' Hourly free-space check. LastRun starts at MinValue and is shared by all instances, so the first
''' run is due at once and later runs come one hour after the last. Run clears the server warnings.
''' For each registered database file that exists, the first ready drive whose name prefixes the
''' file's full path must have at least twice the file's size free. For example, a 10 GB database
''' needs 20 GB free. Scanning stops at the first database that adds a warning, so at most one
''' warning is kept.
''' </summary>
Public Class WarningFreespaceCheckTask
    Inherits ScheduledTask

    Private Shared LastRun As DateTime = DateTime.MinValue

    Public Overrides Function NextRun() As DateTime
        Return LastRun.AddHours(1)
    End Function

    Public Overrides Sub Run()
        Dim dbl = _bc.getRegisteredDBs()

        Dim MinimumFree As Long = 0
        _bc.Settings.ServerInfo.ServerWarnings.Clear()
        Dim alllist As New List(Of String)
        For Each db In dbl
            If IO.File.Exists(db.DatabasePath) Then
                Dim nfo As New IO.FileInfo(db.DatabasePath)
                MinimumFree = nfo.Length * 2

                For Each dri In IO.DriveInfo.GetDrives
                    If dri.IsReady = False Then Continue For
                    If nfo.FullName.StartsWith(dri.Name) Then
                        If dri.AvailableFreeSpace < MinimumFree Then
                            _bc.Settings.ServerInfo.ServerWarnings.Add(String.Format("Free disk space on {0} is only {1} and below minimum of {2}", dri.Name, AppCore.Utils.HumanizeBytes(dri.AvailableFreeSpace), AppCore.Utils.HumanizeBytes(MinimumFree)))
                        End If
                        Exit For
                    End If
                Next
                If _bc.Settings.ServerInfo.ServerWarnings.Count > 0 Then
                    Exit For
                End If
            End If
        Next

        LastRun = Date.Now
    End Sub
End Class
