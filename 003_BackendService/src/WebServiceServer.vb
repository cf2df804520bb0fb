' Hosts the ServiceStack web service on an HTTP listener for the given BackendCore. Configure
' first installs a raw handler for update file downloads. It then registers shared instances in
' the Funq container: a memory cache client, a static file directory, the backend and one
' APIKeyHolder. Last, it maps URL patterns to request DTO types. Services come from the assembly
' containing HelloService. The backend must be given to the constructor, because Configure
' registers that same instance.
Imports Funq
Imports ServiceStack.CacheAccess
Imports ServiceStack.CacheAccess.Providers
Imports ServiceStack.ServiceHost
Imports ServiceStack.WebHost.Endpoints
Imports ServiceStack.ServiceInterface

Public Class WebServiceServer
	Inherits AppHostHttpListenerBase

	Private _backend As BackendCore

	Public Overrides Sub Configure(container As Container)
		Dim config As New EndpointHostConfig()

		Dim shf2 As New StaticFileHandler2

		' Raw handlers are consulted before route matching. Returning Nothing lets a request fall
		' through to normal routing, so only paths starting with "/update/" reach the shared
		' StaticFileHandler2. A bare "/update" has no trailing slash, so it goes on to the
		' ProgramUpdateRequest route.
		config.RawHttpHandlers.Add(Function(request As ServiceStack.ServiceHost.IHttpRequest) As System.Web.IHttpHandler
															 If request.PathInfo.StartsWith("/update/") Then
																 Return shf2
															 End If

															 Return Nothing
														 End Function)

		SetConfig(config)

		container.Register(Of ICacheClient)(New MemoryCacheClient())
		container.Register(New StaticFileDirectory("kupdates"))

		container.Register(Of BackendCore)(_backend)

		' A single APIKeyHolder serves the whole host, so a key registered during one request
		' stays known to later requests until its hour runs out.
		container.Register(Of APIKeyHolder)(New APIKeyHolder)

		' A DTO may have several routes. A {Name} segment binds that part of the path to the DTO
		' property of the same name.
		Routes.Add(Of BackendServiceClient.Hello)("/hello")
		Routes.Add(Of BackendServiceClient.Hello)("/hello/{Name}")

		Routes.Add(Of BackendServiceClient.ServerInfo)("/serverinfo")

		Routes.Add(Of StaticFile)( _
			 "/files")
		Routes.Add(Of StaticFile)( _
			 "/files/{fn}")

		Routes.Add(Of BackendServiceClient.ServerDatabase)("/database")
		Routes.Add(Of BackendServiceClient.ServerDatabase)("/database/{ID}")
		Routes.Add(Of BackendServiceClient.DatabaseSafeCopyRequest)("/database_safecopy")

		Routes.Add(Of BackendServiceClient.api_DatabaseScheduleInfo_Request)("/database/{DatabaseID}/schedule")

		Routes.Add(Of BackendServiceClient.ServerTask)("/task")

		Routes.Add(Of BackendServiceClient.ServerLicense)("/license")
		Routes.Add(Of BackendServiceClient.ServerBackupSettings)("/backup")
		Routes.Add(Of BackendServiceClient.BackupOneRequest)("/backup/one")
		Routes.Add(Of BackendServiceClient.ServerSettings)("/server/settings")
		Routes.Add(Of BackendServiceClient.ProgramUpdateRequest)("/update")
		Routes.Add(Of BackendServiceClient.ProgramUpdateRequest)("/update/{fn}")
		Routes.Add(Of BackendServiceClient.GenericResponse)("/license/renewviainternet")
		Routes.Add(Of BackendServiceClient.LicenseRetailRegisterService_Request)("/license/retail_register")
		Routes.Add(Of BackendServiceClient.BuyNow_Request)("/license/buynow")


		Routes.Add(Of BackendServiceClient.api_DatabaseActiveQueries_Request)("/database/activequeries/{DatabaseID}")
		Routes.Add(Of BackendServiceClient.api_DatabaseTransaction_Request)("/database/{DatabaseID}/transaction/delete")

		' Versioned app API. Some routes bind to nested Request types of controller classes rather
		' than to dto types.
		Routes.Add(Of dto.ServerInfo)("/api/v1/app/serverinfo")
		Routes.Add(Of dto.LoginRequest)("/api/v1/app/login")
		Routes.Add(Of RenveLio.API.v1.LoggedinEmployeeController.Request)("/api/v1/app/employee/loggedin")
		Routes.Add(Of RenveLio.API.v1.SectionedCountListController.Request)("/api/v1/app/stocktake/sectioned/active")
		Routes.Add(Of dto.StockTakeSectionCheckOneRequest)("/api/v1/app/stocktake/sectioned/check_one")
		Routes.Add(Of dto.StockTakeSectionCountOneRequest)("/api/v1/app/stocktake/sectioned/count_one")
		Routes.Add(Of RenveLio.API.v1.StockInfoController.Request)("/api/v1/app/stock_info/by/barcode/{Barcode}")
		Routes.Add(Of dto.PurchaseOrderAddToPending)("/api/v1/app/purchase_order/addtopending")
		Routes.Add(Of RenveLio.API.v1.StockTakeListController.Request)("/api/v1/app/stocktake")
		Routes.Add(Of dto.StockTakeCheckOneRequest)("/api/v1/app/stocktake/check_one")
		Routes.Add(Of dto.StockTakeCountOne)("/api/v1/app/stocktake/count_one")
		Routes.Add(Of RenveLio.API.v1.WarehouseTransferListController.Request)("/api/v1/app/warehousetransfer/pending")
		Routes.Add(Of RenveLio.API.v1.WarehouseTransferFindItemController.Request)("/api/v1/app/warehousetransfer/find_item")
		Routes.Add(Of RenveLio.API.v1.WarehouseTransferUpdateItemController.Request)("/api/v1/app/warehousetransfer/update_detail")


	End Sub

	''' <summary>
	''' The service name and the scanned assembly are fixed. The backend is only stored here and is
	''' registered when Configure runs.
	''' </summary>
	Public Sub New(backend As BackendCore)
		MyBase.New("siBackend Web Service", GetType(HelloService).Assembly)
		_backend = backend
	End Sub

End Class
