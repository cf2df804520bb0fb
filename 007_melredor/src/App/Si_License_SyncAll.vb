' Background task that syncs every customer appearing in SI_LICENSE with the license web server,
' each inside its own save block. A failure rolls back that customer's block and rethrows, ending
' the whole run. Cancellation is only checked after a customer finishes.
Imports AppCore
Imports melredor.DD
Imports melredor.DD.App

Namespace App
Public Class Si_License_SyncAll
    Inherits DataTaskBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Sync Customer Licenses To Web"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim custlist = ddx.getSQLScalarValuesInteger("select distinct CUSTOMERNO from SI_LICENSE")
        Dim count As Integer = 1
        Dim totalcount As Integer = custlist.Count

        For Each custno In custlist
            ' Progress is reported before each customer, so count runs from 1 up to the total.
            Me.ReportTaskProgressNonPerc(totalcount, count, "Sync")
            Try
                'Close db as no need to keep open
                ddx.BeginSave()
                App.Si_License.SyncCustomerANA(ddx, custno)
                ddx.EndSave()
            Catch ex As Exception
                ddx.RollbackTransaction()
                Throw
            End Try
            count += 1

            If Me.TaskController.CancellationRequested Then
                Exit For
            End If
        Next

    End Sub

    Public Overrides Sub Setup(dtc As DataTaskController)
    End Sub

End Class
End Namespace
