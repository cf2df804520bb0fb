' Provides one shared set of brand details (name, logo, icon, website), built on first access to
' Instance. It reads branding.si from the application folder and looks up its full text in a table
' of known codes. A match selects that brand's resources; a missing file or any other text falls
' back to the default brand.
Imports System.Drawing

Public Class Branding
    Property Name As String
    Property Logo As Image
    Property AppIcon As Icon
    Property Website As String

    Private Shared _instance As Branding = Nothing

    Private Sub New()

    End Sub

    Public Shared ReadOnly Property Instance As Branding
        Get
            If _instance Is Nothing Then
                _instance = New Branding
                Dim codes As Dictionary(Of String, String) = New Dictionary(Of String, String)
                codes.Add("6842b852-07bc-4013-a7cf-397c2663ca78", "pc24")
                Dim cind As String = Nothing
                Dim fn = IO.Path.Combine(My.Application.Info.DirectoryPath, "branding.si")
                If IO.File.Exists(fn) Then
                    Dim c = IO.File.ReadAllText(fn)
                    ' The whole file text must equal a code exactly, with no trimming, so a
                    ' trailing newline or space means no match.
                    If codes.ContainsKey(c) Then
                        cind = codes.Item(c)
                    End If
                End If

                Select Case cind
                    Case "pc24"
                        _instance.Name = "QuaviZo"
                        _instance.Logo = My.Resources.logo_sized_quavizo
                        _instance.AppIcon = My.Resources.app_icon_generic
                        _instance.Website = "www.quavizo.example"
                    Case Else
                        _instance.Name = "BelbeTra+"
                        _instance.Logo = My.Resources.loginlogo2015
                        _instance.AppIcon = My.Resources.si_ico_2015
                        _instance.Website = "www.belbetra.example"
                End Select
            End If
            Return _instance
        End Get
    End Property


End Class
