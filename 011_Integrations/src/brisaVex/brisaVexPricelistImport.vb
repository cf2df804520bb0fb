' Runs a price list import from the hub as a chain of tasks that all share this object. A download
' task writes the XML to a temp folder, a parse task fills ItemsToImport from it, and an items
' task follows. An images task runs too when ImportImages allows it, and this object gives it
' ImagesToGet and tmpdir through IPricelistImageSource. Setup runs inside Run before any task is
' added, so tmpdir exists and ImportImages reflects configuration. The concurrent queues and
' PricelistGenerated are the state the tasks pass between them.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Xml.Serialization
Imports melredor
Imports ServiceStack.Text

Namespace brisaVex
    Public Class brisaVexPricelistImport
        Inherits DTaskMaster
        Implements IPricelistImageSource
        Public ImagesToGet As New ConcurrentQueue(Of PricelistImage)
        Public ItemsToImport As New ConcurrentQueue(Of Pricelist_Payload.Item)
        Public tmpdir As String
        Public Property ImportImages As Boolean = True
        Public Property supplier As melredor.Supplier.Crmaster
        ''' <summary>
        ''' Defaults to today until the parse task overwrites it with the file's generated value.
        ''' </summary>
        Public Property PricelistGenerated As Date = Date.Today

        Private ReadOnly Property ImageSource_ImagesToGet As ConcurrentQueue(Of PricelistImage) Implements IPricelistImageSource.ImagesToGet
            Get
                Return ImagesToGet
            End Get
        End Property
        Private ReadOnly Property ImageSource_tmpdir As String Implements IPricelistImageSource.tmpdir
            Get
                Return tmpdir
            End Get
        End Property
        ''' <summary>
        ''' The hub's price lists carry no placeholder image to skip.
        ''' </summary>
        Private ReadOnly Property ImageSource_PlaceholderImageSHA1 As String Implements IPricelistImageSource.PlaceholderImageSHA1
            Get
                Return Nothing
            End Get
        End Property


        Sub Setup(ByVal baseddx As MelreDorContext)
            ImportImages = baseddx.Config.getConfigBool("brisavex.subscribe.pricelist.images.import", True)
            'tmp dir
            tmpdir = Path.Combine(Path.GetTempPath(), "brisavex-pricelist")
            ' Any folder left from an earlier run is wiped, so a stale pricelist.xml is never
            ' parsed. The folder name is fixed, so two imports running at once would share it.
            If Directory.Exists(tmpdir) Then
                Directory.Delete(tmpdir, True)
            End If
            Directory.CreateDirectory(tmpdir)
        End Sub

        Overrides Sub Run(ByVal baseddx As MelreDorContext)

            Try

                Setup(baseddx)

                ' Tasks are added in pipeline order. The parse task opens the pricelist.xml that
                ' the download task writes, and it fills ItemsToImport for the items task.
                Dim dwnld As New brisaVexPricelistImport_Download
                dwnld.SharedData = Me
                addTask(dwnld)


                Dim parse As New brisaVexPricelistImport_ParseFileTask
                parse.SharedData = Me
                addTask(parse)

                Dim itemstask As New brisaVexPricelistImport_ItemsTask
                itemstask.SharedData = Me
                addTask(itemstask)

                If ImportImages Then
                    Dim imgstask As New PricelistImportWS_ImagesTask
                    imgstask.SharedData = Me
                    addTask(imgstask)
                End If


            Catch ex As Exception
                ' A failure while setting up is reported, and MyBase.Run is then skipped.
                RaiseExceptionHappened(ex)
                Exit Sub
            End Try
            MyBase.Run(baseddx)
        End Sub

    End Class
End Namespace
