Imports melredor


''' <summary>
''' One image to fetch for a stock item, queued on ImagesToGet.
''' </summary>
Public Class PricelistImage

    Public Property StockNo As Integer

    ''' <summary>
    ''' The URL of the image
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ImageURL As String

    ''' <summary>
    ''' The Position of the image in the list of Images. 1 is the first (Primary) Image
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Position As Integer

End Class
''' <summary>
''' One product as read from a supplier feed. Each ParseFile handler builds one of these per product
''' and enqueues it on ItemsToImport.
''' </summary>
Public Class PricelistItem

    Public Property ProductCode As String
    Public Property Barcode As String

    Public Property Description As String
    ''' <summary>
    ''' Some suppliers only have a Description, set them as choice 1 for descriptions.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProductName As String

    ''' <summary>
    ''' For Stuff like HDMI product, this is the detail description. 
    ''' Put Here the "Title", then the preamble parts of the description, then the bullet
    ''' points. The title would be the Only description on a thermal printer product.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Memo As String

    ''' <summary>
    ''' Category and imageURLs start as empty lists, so parsers can add to them without checking for
    ''' null.
    ''' </summary>
    Public Property Category As New List(Of String)

    Public Property HasStock As Boolean

    Public Property ListPrice As Decimal

    Public Property StockQty As Integer

    Public Property BrandName As String

    Public Property ProductPageURL As String

    Public Property Model As String

    Public Property mass_kg As Decimal
    Public Property width_ As Decimal
    Public Property height_ As Decimal
    Public Property length_ As Decimal

    Public Property imageURLs As New List(Of String)

    ''' <summary>
    ''' Some "Pricelist" feeds are in actual fact multiple stockitems under 1 supplier code. teldeRio
    ''' needs to see these as "Master" items with children
    ''' </summary>
    ''' <remarks></remarks>
    Public IsComboMaster As Boolean = False
    Public ComboMasterCode As String

    ''' <summary>
    ''' Nothing means no warranty was given, which is distinct from zero months.
    ''' </summary>
    Public Property WarrantyInMonths As Integer? = Nothing
    Public Property RecommendedRetailPrice As Decimal
    Public Property Attributes As New Dictionary(Of String, String)
    Public Property Features As New Dictionary(Of String, String)
End Class
''' <summary>
''' if you're going to implement WEB SERVICE based integrations, the Parsing, product grabbing and Export has already been done. 
''' 
''' Your job is to Parse and convert your supplier's pricelist to either spreadsheet, an XML file,  or an API call to us.
''' 
''' If you are familiar with Scheduled Tasks, you can add your class into the ScheduleTasks Maintenance Screen, or use the TaskController to control your Task.
''' 
''' Put your work in a subfolder of 'Integrations'
''' 
''' </summary>
''' <remarks></remarks>

Public Class PricelistImportWSBase
    Inherits DTaskMaster
    Implements IPricelistImageSource
    Public ImagesToGet As New Concurrent.ConcurrentQueue(Of PricelistImage)

    Public ItemsToImport As New Concurrent.ConcurrentQueue(Of PricelistItem)
    ''' <summary>
    ''' A ConcurrentBag keeps duplicates, so the same stock number can appear more than once.
    ''' </summary>
    Public stocknosOnPricelist As New Concurrent.ConcurrentBag(Of Integer)
    Public itemstopostprocess As New HashSet(Of Integer)

    ''' <summary>
    ''' Handle if you intend Parsing files on disk before they are being Mapped and Inserted. Have a look at ParseFile as an example
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ParseFile(fn As String)
    ''' <summary>
    ''' Raising the event is the whole parse step. With no ParseFile handler attached, the step
    ''' completes and ItemsToImport stays empty.
    ''' </summary>
    Sub GoParseFile(fn As String)
        RaiseEvent ParseFile(fn)
    End Sub

    ''' <summary>
    ''' Run sets this before any task runs. The download and parse tasks both build their file path
    ''' from it.
    ''' </summary>
    Public tmpdir As String

    Private ReadOnly Property ImageSource_ImagesToGet As Concurrent.ConcurrentQueue(Of PricelistImage) Implements IPricelistImageSource.ImagesToGet
        Get
            Return ImagesToGet
        End Get
    End Property
    Private ReadOnly Property ImageSource_tmpdir As String Implements IPricelistImageSource.tmpdir
        Get
            Return tmpdir
        End Get
    End Property
    Private ReadOnly Property ImageSource_PlaceholderImageSHA1 As String Implements IPricelistImageSource.PlaceholderImageSHA1
        Get
            Return PlaceholderImageSHA1
        End Get
    End Property


    ''' <summary>
    ''' Mark items on supplierxref as 'discontinued' if they do not appear on the import attempt.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MarkDiscontinued As Boolean = False
    ''' <summary>
    ''' Default is to parse the file to the price column in supplierxref
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseRRP As Boolean = False

    ''' <summary>
    ''' Option to not to Import the Images at all. Primary Use-case: Import Product Titles and descriptions only
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ImportImages As Boolean = True

    ''' <summary>
    ''' Some Images are not appreciated by the end users. If you can calculate the SHA1 of the image manually, it
    ''' can be filled in here and those images will be deleted from the Local Database (leaving the system still with
    ''' 'no image'. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PlaceholderImageSHA1 As String = Nothing

    ''' <summary>
    ''' Not all suppliers make it easy to specify which file to insert, let alone automate the process. If the file 
    ''' changes daily, do not specify a filename, let the scheduled task set the file. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property PricelistURL As String

    Public Property supplierno As Integer
    Public Property stgroupno As Integer

    Property BearerToken As String = Nothing
    Property AcceptHeader As String = "text/xml"
    ''' <summary>
    ''' If you add Extra Tasks, you can access the MelreDor Work-Environment here.
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <remarks></remarks>
    Public Event AfterPipelineSetup(ddx As MelreDorContext)

    ''' <summary>
    ''' Override if you would like to override what tasks get created. Typical use is adding, after downloading,  a Decompress 7z Task...
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function CreateDownloader() As DTask
        ' An override must still leave the feed at stock.xml in tmpdir, because the parse task
        ' reads that fixed path.
        Dim dlx As New PricelistImportWS_Download
        dlx.SharedData = Me
        Return dlx
    End Function
    ''' <summary>
    ''' The task order is download, parse, items, images, post-process, discontinue. ImportImages
    ''' and MarkDiscontinued are read here, so they must be set before Run; changing them later does
    ''' not alter the current run.
    ''' </summary>
    Private Sub DefaultPipeline()
        Dim tx = CreateDownloader()

        Me.addTask(tx)
        Dim pfx As New PricelistImportWS_ParseFileTask
        pfx.SharedData = Me
        Me.addTask(pfx)


        Dim it As New PricelistImportWS_ItemsTask
        it.SharedData = Me
        Me.addTask(it)


        If ImportImages Then
            Dim it2 As New PricelistImportWS_ImagesTask
            it2.SharedData = Me
            Me.addTask(it2)
        End If

        Dim pp As New PricelistImportWS_PostProcessItems
        pp.SharedData = Me
        Me.addTask(pp)

        If MarkDiscontinued Then
            Dim it3 As New PricelistImportWS_Discontinue
            it3.SharedData = Me
            Me.addTask(it3)
        End If
    End Sub
    Public Overrides Sub Run(baseddx As MelreDorContext)


        Try
            ' The folder name includes the import class and supplier, so each supplier's import has
            ' its own folder and stock.xml, and each run wipes what its previous run left.
            tmpdir = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, $"si-pricelistws-{Me.GetType().Name}-{supplierno}")
            Try
                If IO.Directory.Exists(tmpdir) Then

                    ' Deleting and recreating empties the folder, so only files from this run are
                    ' in it.
                    IO.Directory.Delete(tmpdir, True)
                    IO.Directory.CreateDirectory(tmpdir)
                Else
                    IO.Directory.CreateDirectory(tmpdir)
                End If
            Catch ex As Exception


                ' If the delete failed part-way but the folder still exists, the run carries on in
                ' it, possibly with older files still inside.
                If Not IO.Directory.Exists(tmpdir) Then
                    Throw New Exception($"Could not create temporary working directory! Try again after restart. {tmpdir}")
                End If
            End Try

            DefaultPipeline()
            ' This is raised after the default tasks are added, so handlers can add further tasks
            ' using the same context.
            RaiseEvent AfterPipelineSetup(baseddx)
        Catch ex As Exception
            ' Setup failures are reported and the pipeline is never started. Run returns without
            ' calling the base.
            RaiseExceptionHappened(ex)
            Return
        End Try
        MyBase.Run(baseddx)
    End Sub


End Class

Public Class PricelistImportWS_Download
    Inherits melredor.MaintenanceBase
    Public Property SharedData As PricelistImportWSBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Download Pricelist"
        End Get
    End Property
    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        ' The file is always named stock.xml, whatever the feed format; CSV feeds are saved under
        ' this name too.
        Dim lf = IO.Path.Combine(SharedData.tmpdir, "stock.xml")
        Dim prx As New siWebRestClient

        ' No Authorization header is sent when the token is empty or Nothing.
        If Not String.IsNullOrEmpty(SharedData.BearerToken) Then
            prx.StandardHeaders.Add("Authorization", $"Bearer {SharedData.BearerToken}")
        End If
        ReportProgress(0, "Downloading File")
        AddHandler prx.Progress, AddressOf OnProgress
        Dim rurl = SharedData.PricelistURL
        prx.cts = TaskController.cts
        prx.DownloadToFile(rurl, lf, SharedData.AcceptHeader)


    End Sub

    Private Sub OnProgress(tperc As Integer, status As String)
        ReportProgress(tperc, $"Download {status}")

    End Sub


End Class

Public Class PricelistImportWS_ParseFileTask
    Inherits melredor.MaintenanceBase
    Public Property SharedData As PricelistImportWSBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Parse"
        End Get
    End Property
    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        Dim lf = IO.Path.Combine(SharedData.tmpdir, "stock.xml")

        ReportProgress(0, "Parsing")


        SharedData.GoParseFile(lf)


    End Sub

End Class
