' Background task that recomputes server and computer counts for every customer listed in
' dbmaster, all inside a single save block.
Imports AppCore
Imports melredor.DD
Imports melredor.DD.App

Namespace App
Public Class Si_License_UpdateStats
    Inherits DataTaskBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Update Customer Stats"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim custlist = ddx.getSQLScalarValuesInteger("select custno from dbmaster")
        Dim count As Integer = 1
        Dim totalcount As Integer = custlist.Count
        ddx.BeginSave()
        For Each custno In custlist
            Me.ReportTaskProgressNonPerc(totalcount, count, "Stats")
            App.Si_Client.UpdateStatsForCustomer(ddx, custno)
            count += 1

            ' Cancelling leaves the loop early but still reaches EndSave for the customers already
            ' processed.
            If Me.TaskController.CancellationRequested Then
                Exit For
            End If
        Next
        ddx.EndSave()

    End Sub

    Public Overrides Sub Setup(dtc As DataTaskController)
    End Sub

End Class
End Namespace
