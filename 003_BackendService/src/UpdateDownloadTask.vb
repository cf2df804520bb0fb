''' <summary>
''' Background task that checks for a program update and downloads every frontend and backend file
''' the check lists into the server file path, reporting status as it goes. Lambdas attached to the
''' downloader relay its file-size calculation, progress and completion events to ReportStatus.
''' Progress is reported only when the first percentage value changes, so repeated events at the
''' same percentage send no status. Run blocks, polling IsBusy every 5 ms and calling Stop whenever
''' cancellation is requested. Exceptions whose message contains "not be resolved" are rethrown as a
''' new exception prefixed "Internet not working"; others are rethrown unchanged.
''' </summary>
Public Class UpdateDownloadTask
    Inherits BackendTaskBase

    Public Overrides Sub Run()
        Try
            ReportStatus("Checking for Update", 0)
            Dim info = SharedTaskFunctions.CheckProgramUpdate
            ReportStatus("Starting download of update...", 0)
            Dim Downloader = New BackendService.Bn.Classes.FileDownloader(True)
            With Downloader
                AddHandler .CalculatingFileSize,
                    Sub(sender As Object, fileNumber As Integer)
                        ReportStatus(String.Format("Calculating file sizes - file {0} of {1}", fileNumber, Downloader.Files.Count), 0)
                    End Sub
                AddHandler .Completed,
                    Sub(sender As Object, e As System.EventArgs)
                        ReportStatus("Download Completed", 100)
                    End Sub
                Dim lastreportperc As Decimal = -1
                AddHandler .ProgressChanged,
                    Sub(sender, eventargs)
                        Dim msg = String.Format("Downloaded {0} of {1} ({2}%)", BackendService.Bn.Classes.FileDownloader.FormatSizeBinary(Downloader.TotalProgress, 2), BackendService.Bn.Classes.FileDownloader.FormatSizeBinary(Downloader.TotalSize, 2), Downloader.Percentage(0))
                        msg &= String.Format(" - {0}/s", BackendService.Bn.Classes.FileDownloader.FormatSizeBinary(Downloader.DownloadSpeed, 2))
                        If lastreportperc <> Downloader.Percentage(0) Then
                            ReportStatus(msg, CInt(Downloader.Percentage(0)))
                            lastreportperc = Downloader.Percentage(0)
                        End If
                    End Sub

                .DeleteCompletedFilesAfterCancel = True

                .Files.Clear()

                .LocalDirectory = BackendSettings.ServerFilePath
                For Each nfo In info.frontend
                    .Files.Add(New BackendService.Bn.Classes.FileDownloader.FileInfo(nfo))
                Next
                For Each nfo In info.backend
                    .Files.Add(New BackendService.Bn.Classes.FileDownloader.FileInfo(nfo))
                Next

                .Start()
                While .IsBusy
                    If CancelRequested Then
                        .[Stop]()
                    End If
                    Threading.Thread.Sleep(5)
                End While
            End With
        Catch ex As Exception
            If ex.Message.ToLowerInvariant.Contains("not be resolved") Then
                Throw New Exception("Internet not working" & vbCrLf & ex.Message)
            Else
                Throw
            End If
        End Try
    End Sub

End Class
