' Download step of the import. It fetches the customer price list from the hub as XML and writes
' it to pricelist.xml in the shared temp folder, forwarding progress while it streams.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports melredor

Namespace brisaVex
Public Class brisaVexPricelistImport_Download
    Inherits MaintenanceBase


    Public Property SharedData As brisaVexPricelistImport
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Download Pricelist"
        End Get
    End Property

    Public Overrides Sub Run(ByVal ddx As MelreDorContext)
        'path to put info file
        Dim filepath = Path.Combine(SharedData.tmpdir, "pricelist.xml")
        ' supplier must be set on SharedData before Run, because Setup does not fill it.
        Dim supplier = SharedData.supplier
        ' SSL is a Shared flag, so this new client's BuildURL uses https only if DetectSSL
        ' succeeded earlier in the process.
        Dim client As New brisaVexClient()
        'auth with the supplier api key
        client.setAuth(supplier.brisavex_apikey, supplier.brisavex_apikey)

        'report download progress
        AddHandler client.Progress, AddressOf ReportProgress

        'grab the pricelist xml
        client.WebRequestWithProgressToFile(client.BuildURL("pricelist", "customer"), "GET", filepath, "application/xml")
        RemoveHandler client.Progress, AddressOf ReportProgress
    End Sub


End Class
End Namespace
