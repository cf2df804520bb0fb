' Test-connection task built on ShopifyTask: it gets an API client from the base class and either
' requests the shop record or lists locations as value/description pairs.
Imports melredor
Imports melredor.Components
Imports Newtonsoft.Json
Imports melredor.Misc
Imports Integrations.Shopify.Rest

Namespace Shopify

	''' <summary>
	''' Class for running Shopify Tasks
	''' </summary>
	Public Class ShopifyTestConnection
		Inherits ShopifyTask

		Public Overrides ReadOnly Property TaskName As String
			Get
				Return "Test Connection"
			End Get
		End Property

		Public Sub New(s As ShopifySettings, sl As App.Core_Link_Main)
			MyBase.New(s, sl)
		End Sub

		Public Sub TestConnection()
			Dim c = GetAPIClient()
			' The returned shop is not inspected; making the request is the whole check.
			Dim shop = c.GetShop()
		End Sub

		Public Overloads Overrides Sub Run(ddx As MelreDorContext)

		End Sub

		Public Function GetLocations() As List(Of GenericValueDescriptionClass)
			Dim list As New List(Of GenericValueDescriptionClass)
			Dim apiClient As ShopifyAPIClient = GetAPIClient()
			Dim locations As List(Of Rest.Location) = apiClient.GetLocationList()

			For Each location In locations
				' Each location's id becomes the value and its name the description.
				list.Add(New GenericValueDescriptionClass(location.id, location.name))
			Next

			Return list

		End Function

	End Class
End Namespace
