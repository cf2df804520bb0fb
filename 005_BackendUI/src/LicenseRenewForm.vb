' Form for renewing the server license in three ways: by typing a license code, by loading a
' license file, or by asking the backend to renew over the internet, all through the client held
' in _bc. The caller must set _bc and _serverinfo before showing the form, because the Shown
' handler reads the client ID, server UID and module flags from _serverinfo. A valid renewal
' closes the form, and failures are reported through msgboxerror.
Imports System.Windows.Forms

Public Class LicenseRenewForm
    Public Property _bc As BackendServiceClient.BackendClient
    Public Property _serverinfo As BackendServiceClient.ServerInfo

    Private Sub btnRenew_Click(sender As Object, e As EventArgs) Handles btnRenew.Click
        ' An empty code is rejected here so the backend is never called without a license source.
        If String.IsNullOrEmpty(fLicenseCode.Text) Then
            msgboxerror("License Code Required")
            Exit Sub
        End If

        Dim licensecode As String = fLicenseCode.Text
        Try
            ' The code is passed with empty file contents, and the file button does the reverse,
            ' so each call supplies one source.
            Dim newlicense As BackendServiceClient.ServerLicense = _bc.NewLicenseKey(licensecode, "")
            If newlicense.Valid Then
                MsgBox("Valid", MsgBoxStyle.OkOnly, "si ")
                Me.Close()
            Else
                msgboxerror(newlicense.Status)
            End If
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts a space before every uppercase letter, so "ReportBuilder" becomes " Report Builder",
    ''' with a leading space because the first letter is uppercase.
    ''' </summary>
    Private Function PascalCaseToDescription(pc As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim c As Char
        For i = 0 To pc.Length - 1
            c = pc(i)
            If Char.IsUpper(c) Then
                sb.Append(" ")
                sb.Append(c)
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function

    Private Sub PopModules()
        CheckedListBoxModules.Items.Clear()

        For Each avmod As String In _serverinfo.License.Modules.Keys
            ' Each module's value in the license is used as that item's checked state.
            CheckedListBoxModules.Items.Add(PascalCaseToDescription(avmod), _serverinfo.License.Modules(avmod))
        Next
    End Sub

    Private Sub LicenseRenewForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        fClientID.Text = _serverinfo.ClientID
        fServerUid.Text = _serverinfo.serverUID
        PopModules()
    End Sub

    Private Sub btnRequestFromWeb_Click(sender As Object, e As EventArgs) Handles btnRequestFromWeb.Click
        Try
            ' DoEvents lets the disabled button repaint before the blocking call, and the Finally
            ' block re-enables it even if the call throws.
            btnRequestFromWeb.Enabled = False
            Application.DoEvents()

            Dim resp As BackendServiceClient.GenericResponse = _bc.RenewLicenseViaInternet()
            If resp.Success Then
                ' Choosing OK closes the form, and Cancel leaves it open.
                If MsgBox(resp.Response, MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "SI") = MsgBoxResult.Ok Then
                    Me.Close()
                End If
            Else
                MsgBox(resp.Response, MsgBoxStyle.Exclamation, "SI")
            End If
        Catch ex As Exception
            msgboxerror(ex)
        Finally
            btnRequestFromWeb.Enabled = True
            Application.DoEvents()
        End Try
    End Sub

    Private Sub bLicenseFile_Click(sender As Object, e As EventArgs) Handles bLicenseFile.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "SILIC Files(*.SILIC)|*.SILIC|All files (*.*)|*.*"
        ofd.Multiselect = False
        If ofd.ShowDialog() = DialogResult.OK Then
            Dim fn As String = ofd.FileName.ToLower()
            Dim filecontents As String = My.Computer.FileSystem.ReadAllText(fn)
            Try
                Dim newlicense As BackendServiceClient.ServerLicense = _bc.NewLicenseKey("", filecontents)
                If newlicense.Valid Then
                    MsgBox("Valid", MsgBoxStyle.OkOnly, "si ")
                    Me.Close()
                Else
                    msgboxerror(newlicense.Status)
                End If
            Catch ex As Exception
                msgboxerror(ex)
            End Try
        End If

    End Sub

    Private Sub bSaveClientID_Click(sender As Object, e As EventArgs) Handles bSaveClientID.Click
        Try
            _serverinfo.ClientID = fClientID.Text
            ' The server's returned info replaces the local copy, but if the call throws, ClientID
            ' has already been changed locally.
            _serverinfo = _bc.UpdateServerInfo(_serverinfo)
        Catch ex As Exception
            msgboxerror(ex)
        Finally

        End Try
    End Sub
End Class
