' Reads the shop's configuration entries from the Prestashop web service into Mapping as
' name-value pairs and derives PSVersion from them; Setup and Cleanup do nothing.
Imports melredor
Imports System.Xml.Linq

Namespace Prestashop
Public Class PrestashopConfig
  Inherits WSItemBase

  Public Mapping As New Dictionary(Of String, String)()

  Public Sub New(main As Prestashop)
    MyBase.New(main)
    Title = "Prestashop Config"
  End Sub


  Public Overrides Sub Setup(ddx As melredor.MelreDorContext)
  End Sub

  ''' <summary>
  ''' Stays 1.0 unless a version key parses. PS_VERSION_DB is read after PS_INSTALL_VERSION, so it
  ''' wins when both parse, and a value System.Version rejects is ignored, leaving the earlier
  ''' version.
  ''' </summary>
  Public Property PSVersion As New System.Version(1, 0)
  Public Overrides Sub Run(ddx As melredor.MelreDorContext)
    Dim url As String = ImporterMain.buildAPIUrl("/configurations?display=full")

    Const unit As String = "configuration"


    RaiseItemProgress(100, 0, "Retrieving Prestashop Config...")
    Const offset As Integer = 0
    Const top As Integer = 5

    Dim loadedxml As XElement = ImporterMain.WebGet(url, offset, top)

    RaiseItemProgress(100, 99, "storing")
    ' A later Run overwrites existing keys but never removes old ones.
    For Each ps_config As XElement In loadedxml.Descendants(unit)
      Mapping(CStr(ps_config.Element("name"))) = CStr(ps_config.Element("value"))
    Next

    'PS_VERSION_DB	PS_INSTALL_VERSION
    If Mapping.ContainsKey("PS_INSTALL_VERSION") Then
      Try
        PSVersion = New System.Version(Mapping("PS_INSTALL_VERSION"))
      Catch ex As Exception

      End Try
    End If
    If Mapping.ContainsKey("PS_VERSION_DB") Then
      Try
        PSVersion = New System.Version(Mapping("PS_VERSION_DB"))
      Catch ex As Exception
      End Try
    End If

  End Sub

  Public Overrides Sub Cleanup(ddx As melredor.MelreDorContext)
  End Sub

End Class
End Namespace
