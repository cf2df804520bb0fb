' Parse step of the import. It reads pricelist.xml from the shared temp folder and deserialises it
' with ServiceStack into a Pricelist_Payload. It then records the payload's generated date and
' enqueues each item into ItemsToImport.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports melredor
Imports ServiceStack.Text

Namespace brisaVex
Public Class brisaVexPricelistImport_ParseFileTask
    Inherits MaintenanceBase

    Public Property SharedData As brisaVexPricelistImport
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Parse"
        End Get
    End Property


    Public Overrides Sub Run(ByVal ddx As MelreDorContext)
        Dim infopath = Path.Combine(SharedData.tmpdir, "pricelist.xml")
        ReportProgress(0, "Parsing")

        ' FileMode.Open requires the file to exist, so this fails if the download step wrote
        ' nothing.
        Using fs As New FileStream(infopath, FileMode.Open, FileAccess.Read)
            Dim pt = ServiceStack.Text.XmlSerializer.DeserializeFromStream(Of Pricelist_Payload)(fs)

            SharedData.PricelistGenerated = pt.generated

            For Each item In pt.items
                SharedData.ItemsToImport.Enqueue(item)
            Next
        End Using

    End Sub
End Class
End Namespace
