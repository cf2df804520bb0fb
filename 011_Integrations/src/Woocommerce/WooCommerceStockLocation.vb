' Mirrors the shop's active warehouses as terms of a "location" taxonomy on the WordPress side.
' Run stops with a notice unless a username and application password are set. It then loads every
' existing location once and indexes it by ID and by normalized name. Each warehouse with no link
' is matched to a location of the same name or creates one, and the link is saved. Every linked
' warehouse whose location was loaded then has its remote name renamed to match.
Imports System.Net
Imports AppCore
Imports melredor
Imports Newtonsoft.Json

Namespace Woocommerce

	Public Class StockLocation
		Public Property id As Integer
		Public Property count As Integer
		Public Property description As String
		Public Property link As String
		Public Property name As String
		Public Property slug As String
		Public Property taxonomy As String
		Public Property parent As Integer
		Public Property meta As List(Of Object)
		Public Property _links As Links
	End Class

	Public Class StockLocationQuantity
		Public Property id As Integer
		Public Property quantity As Integer?
	End Class


	Public Class WooCommerceStockLocation : Inherits Integrations.Woocommerce.WooCommerceTask

		Public Overrides ReadOnly Property TaskName As String
			Get
				Return "Stock Location"
			End Get
		End Property

		Sub New(s As Settings, sl As App.Core_Link_Main)
			mybase.New(s, sl)
		End Sub

		''' <summary>
		''' Lower-cases and trims so " Main " and "main" find the same location; a null name throws.
		''' </summary>
		Private Function name2lookup(name As String) As String
			Return name.ToLowerInvariant.Trim
		End Function

		Public Overrides Sub Run(ddx As MelreDorContext)

			If String.IsNullOrEmpty(ShopSettings.ApplicationPassword) Then
				Notices.Add("Shop Location Plugin Requires Application Password")
				Return
			End If

			If String.IsNullOrEmpty(ShopSettings.Username) Then
				Notices.Add("Shop Location Plugin Requires Username")
				Return
			End If

			Dim client = GetAPIClient()
			' Set before any request so the list, POST and PUT below use area wp, version v2.
			client.APIversion = "v2"
			client.APIarea = "wp"

			Dim linksearch = ShopLink.GetLinkLookup(ddx, App.Core_Link_Entitytype.StockLocation)

			Dim APIupdate = Sub(m As String) ReportProgress(1, $"Getting Stock Location List - {m}")

			Dim knownEntitiesByID As New Dictionary(Of Integer, StockLocation)
			Dim knownEntitiesByName As New Dictionary(Of String, StockLocation)

			ReportProgress(1, "Getting Stock Location List")

			Dim qs As Dictionary(Of String, String) = New Dictionary(Of String, String)
			qs("orderby") = "id"

			Try
				Dim roots = client.RetrieveList(Of StockLocation)("location", qs, APIupdate)
				For Each entity In roots
					knownEntitiesByID(entity.id) = entity
					knownEntitiesByName(name2lookup(entity.name)) = entity
				Next
			Catch ex As RestWebException

				' A 404 on the list call is reported as the plugin being absent; any other failure
				' is rethrown unchanged.
				If ex.statuscode = HttpStatusCode.NotFound Then
					Throw New InvalidBizException("Stock Location Plugin Not Installed")
				End If

				Throw
			End Try

			For Each entity In melredor.Stock.Stock_Warehouse.ActiveWarehouses(ddx)

				Try

					ReportProgress(0, $"{entity.name}")
					Dim lk = linksearch.GetLinkByLocalID(ddx, entity.warehouseno)

					' Only unlinked warehouses are matched or created; linked ones go straight to
					' the rename check.
					If lk Is Nothing Then

						Dim newname = name2lookup(entity.name)
						lk = linksearch.GetOrCreateLinkByLocalID(ddx, entity.warehouseno)

						Dim foundentitybyname As StockLocation
						If knownEntitiesByName.ContainsKey(newname) Then
							foundentitybyname = knownEntitiesByName(newname)
						Else
							Dim newsl As New StockLocation
							newsl.name = entity.name
							newsl.taxonomy = "location"
							Dim result = client.WebPOST(Of StockLocation)(client.BuildURL("location"), newsl)
							foundentitybyname = DataTransfer.DeSerializeJson(Of StockLocation)(result.Content)
							' Recording the new location by name lets a later warehouse with the
							' same normalized name link to it instead of creating another.
							knownEntitiesByName(newname) = foundentitybyname
						End If

						lk.remote_id = foundentitybyname.id
						ddx.Save(lk)
						knownEntitiesByID(foundentitybyname.id) = foundentitybyname
					End If

					' A link whose remote ID was not in the loaded list is left as it is; nothing
					' is created or renamed for it.
					If knownEntitiesByID.ContainsKey(lk.remote_id) Then
						Dim apiversion = knownEntitiesByID(lk.remote_id)

						' This comparison is case-sensitive while matching by name is not, so
						' renaming "main" to "Main" locally still sends a PUT.
						If Not String.Equals(apiversion.name, entity.name) Then
							apiversion.name = entity.name
							Dim result = client.WebPUT(Of StockLocation)(client.BuildURL("location", apiversion.id), apiversion)
						End If
					End If

				Catch ex As Exception
					' Failures are collected per warehouse so the remaining warehouses are still
					' processed.
					Exceptions.Add(ex)
				End Try

			Next

		End Sub

	End Class

End Namespace
