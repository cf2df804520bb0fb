' Builds hub API URLs by joining path segments under SILINKURL plus "/api/v1/". Once DetectSSL has
' reached the https form of the base address, every URL built is switched to https.
Imports melredor
Namespace brisaVex
Public Class brisaVexClient
    Inherits siWebRestClient
    Public Shared Property SILINKURL As String = "http://sync-service.example"
    Private Shared Property SSL As Boolean = False


    Public Sub DetectSSL()
        Try
            ' SSL is set before the probe, so a probe that throws resets it to False and one that
            ' returns leaves it True. It is Shared, so one call affects every client.
            SSL = True
            Dim url = SILINKURL.Replace("http://", "https://")
            Dim result = WebGetNoCache(url)
        Catch ex As Exception
            SSL = False
        End Try
    End Sub
    Private Function URLFilter(ByVal url As String) As String
        If SSL Then
            If url.ToLowerInvariant.StartsWith("http://") Then
                url = url.ToLowerInvariant.Replace("http://", "https://")
            End If
        End If
        Return url
    End Function
    Function BuildURL(ByVal ParamArray args() As String)
        Dim tmp = String.Join("/", args)
        tmp = SILINKURL & "/api/v1/" & tmp

        Return URLFilter(tmp)
    End Function



End Class
End Namespace
