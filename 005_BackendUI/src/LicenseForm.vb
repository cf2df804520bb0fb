' Shows the backend's licensed modules and lets the user apply a license from a file, from a typed
' key, or by asking the server to renew, and also save the client ID. Settings are fetched when
' the form is shown and bound through SettingsBindingSource, so saving the client ID depends on
' that load having run. Each license action builds a new API client, shows the server's reply and
' closes the form. A BackendServerAPIException shows as a warning and leaves the form open; other
' errors go to msgboxerror.
Imports System.Text
Imports BackendServiceClient

Public Class LicenseForm

    ''' <summary>
    ''' Starts as an empty instance; PopModules replaces it with the server's copy and binds it, so
    ''' bound controls edit this object.
    ''' </summary>
    Dim Settings As New BackendServiceClient.API.Settings

    ''' <summary>
    ''' Puts a space before each uppercase letter, so "ReportDesigner" becomes " Report Designer",
    ''' keeping a leading space.
    ''' </summary>
    Private Function PascalCaseToDescription(pc As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In pc
            If Char.IsUpper(c) Then
                sb.Append(" ")
                sb.Append(c)
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Adds one checked-list item per LicenseModules key, showing the spaced description and the
    ''' key's value as the check state.
    ''' </summary>
    Private Async Function PopModules() As Task
        Dim ws As New BackendServiceClient.BackendServerAPIClient
        Me.Settings = Await ws.GetSettingsAsync()
        Me.SettingsBindingSource.DataSource = Settings
        CheckedListBoxModules.Items.Clear()
        For Each m In Me.Settings.LicenseModules.Keys
            CheckedListBoxModules.Items.Add(PascalCaseToDescription(m), Me.Settings.LicenseModules(m))
        Next
    End Function

    ''' <summary>
    ''' Loading on Shown lets the form appear before the await finishes.
    ''' </summary>
    Private Async Sub LicenseForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Await PopModules()
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Async Sub bLicenseFile_Click(sender As Object, e As EventArgs) Handles bLicenseFile.Click
        Dim licstring As String
        Try
            Dim d = New OpenFileDialog
            d.Filter = "SILIC Files(*.SILIC)|*.SILIC|All files (*.*)|*.*"
            d.Multiselect = False
            If d.ShowDialog = DialogResult.OK Then
                Dim fileToOpen As String = d.FileName.ToLower

                ' The file's whole text is sent as LicenseFileBinary.
                licstring = My.Computer.FileSystem.ReadAllText(fileToOpen)

            Else
                ' A cancelled dialog ends here without calling the server.
                Exit Sub
            End If
            Dim rsp As GenericResponse
            Try

                Dim ws As New BackendServiceClient.BackendServerAPIClient
                Dim req As New API.LicenseRequest
                req.LicenseFileBinary = licstring
                rsp = Await ws.SaveLicense(req)


                msgboxInfo(rsp.Response)
                Me.Close()
            Catch ex As BackendServerAPIException
                msgboxExclaim(ex.Message)
            Catch ex As Exception
                msgboxerror(ex)
            End Try

        Catch ex As Exception
            msgboxerror(ex)
        End Try

    End Sub

    Private Async Sub btnRenew_Click(sender As Object, e As EventArgs) Handles btnRenew.Click
        Try
            Dim rsp As GenericResponse
            Try

                Dim ws As New BackendServiceClient.BackendServerAPIClient
                Dim req As New API.LicenseRequest
                ' The typed key is sent unchanged; it is not checked for being empty.
                req.LicenseKey = fLicenseCode.Text
                rsp = Await ws.SaveLicense(req)


                msgboxInfo(rsp.Response)
                Me.Close()
            Catch ex As BackendServerAPIException
                msgboxExclaim(ex.Message)
            Catch ex As Exception
                msgboxerror(ex)
            End Try

        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Async Sub btnRequestFromWeb_Click(sender As Object, e As EventArgs) Handles btnRequestFromWeb.Click
        Try
            Try
                ' Sends no input; the server decides the renewal.
                Dim rsp = Await New BackendServerAPIClient().RenewLicenseNow
                msgboxInfo(rsp.Response)
                Me.Close()
            Catch ex As BackendServerAPIException
                msgboxExclaim(ex.Message)
            Catch ex As Exception
                msgboxerror(ex)
            End Try

        Catch ex As Exception
            msgboxerror(ex)
        End Try

    End Sub

    Private Async Sub bSaveClientID_Click(sender As Object, e As EventArgs) Handles bSaveClientID.Click
        Try
            ' EndEdit pushes pending control edits into Settings before ClientID is checked.
            SettingsBindingSource.EndEdit()

            'check clientid is not empty
            If String.IsNullOrWhiteSpace(Me.Settings.ClientID) Then
                msgboxExclaim("ClientID Required")
                Exit Sub
            End If

            ' The button is disabled to block repeat saves, and DoEvents repaints it before the
            ' await; Finally re-enables it even on failure.
            Me.bSaveClientID.Enabled = False
            Application.DoEvents()
            Dim ws As New BackendServiceClient.BackendServerAPIClient
            Try
                ' Unlike the license actions, a successful save shows no message and keeps the
                ' form open.
                Await ws.SaveSettingsAsync(Settings)

            Catch ex As Exception
                msgboxerror(ex)

            Finally
                Me.bSaveClientID.Enabled = True

            End Try
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub


End Class
