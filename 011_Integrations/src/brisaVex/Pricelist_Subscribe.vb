' Runs a pricelist import for every supplier record with brisavex_enable set, one after another on
' the same context. Each import object is wired to this task's progress, exception and completion
' reporting only for the length of its own run. When a controller exists, its cancellation token
' source is handed to the import.
Imports Integrations.brisaVex
Imports melredor

Namespace brisaVex
''' <summary>
''' Imports the pricelist of each brisavex-enabled supplier in turn.
''' </summary>
Public Class Pricelist_Subscribe
    Inherits MaintenanceBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Pricelist Subscribe"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim qs = New MelreDorQuery(Of Supplier.Crmaster)(ddx)
        qs.AddWhere("brisavex_enable", True)
        qs.Run()
        For Each supp In qs.List
            Dim import = New brisaVexPricelistImport
            import.supplier = supp
            ' Sharing the controller's token source lets a cancel request reach the import while
            ' it runs, not only between suppliers.
            If Not TaskController Is Nothing Then import.cts = TaskController.cts
            Try
                AddHandler import.ProgressEvent, AddressOf _import_ProgressEvent
                AddHandler import.ExceptionHappened, AddressOf _import_ExceptionHappened
                AddHandler import.CompletedEvent, AddressOf _import_CompletedEvent
                import.Run(ddx)
                ' Collected only when Run returns normally; if it throws, the exception leaves
                ' this loop and later suppliers are not imported.
                Exceptions.AddRange(import.Exceptions)
                Notices.AddRange(import.Notices)
            Finally
                ' Detaching in Finally means these handlers are removed even when Run throws.
                RemoveHandler import.ProgressEvent, AddressOf _import_ProgressEvent
                RemoveHandler import.ExceptionHappened, AddressOf _import_ExceptionHappened
                RemoveHandler import.CompletedEvent, AddressOf _import_CompletedEvent
            End Try
            ' Checked only after a supplier's import returns, so cancelling here skips the
            ' remaining suppliers.
            If Not TaskController Is Nothing AndAlso TaskController.CancellationRequested Then
                Return
            End If
        Next
    End Sub

    Private Sub _import_ProgressEvent(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String)
        ' Only the overall percentage and the per-task message are passed on; totalmsg and
        ' taskperc are dropped.
        ReportProgress(totalperc, taskmsg)
    End Sub

    Private Sub _import_ExceptionHappened(ex As Exception)
        Exceptions.Add(ex)
    End Sub

    Private Sub _import_CompletedEvent()
        ' Raised by each supplier's import, so it can be reported once per supplier.
        ReportCompleted()
    End Sub
End Class
End Namespace
