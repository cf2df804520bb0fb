Imports BackendServiceClient

''' <summary>
''' Activates a retail version through the server, which registers it with the licence server.
''' _bc must be set before the form is shown.
''' </summary>
Public Class RetailRegisterForm
    Public _bc As BackendClient

    Private Sub bActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bActivate.Click
        Try
            bActivate.Enabled = False
            Application.DoEvents()

            ' The server sends its own identity to the licence server; the request carries nothing.
            Dim resp As GenericResponse = _bc.RegisterRetailLicense(New LicenseRetailRegisterService_Request())
            If resp.Success Then
                MsgBox(resp.Response, MsgBoxStyle.Information, "SI")
                Me.Close()
            Else
                MsgBox(resp.Response, MsgBoxStyle.Exclamation, "SI")
            End If
        Catch ex As Exception
            msgboxerror(ex)
        Finally
            bActivate.Enabled = True
        End Try
    End Sub

    Private Sub bClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bClose.Click
        Me.Close()
    End Sub
End Class
