' Pushes local stock items to a WooCommerce shop as products and looks up a single product's shop
' page. Run reads the shop's tax setting, fetches all remote products and categories once, then
' upserts each exported item in its own save transaction while recording remote IDs in the links.
' GetCategoryID and WordpressStringCleaner are called from that per-item loop and share the
' fetched category list, so categories created mid-run are reused by later items. An optional
' cleanup pass afterwards removes links, and their remote products, for items not saved in this
' run.
Imports System.Linq
Imports AppCore
Imports csharpworkarounds
Imports melredor

Namespace Woocommerce
	Public Class WooCommerceProduct : Inherits Integrations.Woocommerce.WooCommerceTask

		Public Overrides ReadOnly Property TaskName As String
			Get
				Return "Product"
			End Get
		End Property

		Sub New(s As Settings, sl As App.Core_Link_Main)
			mybase.New(s, sl)
		End Sub

		''' <summary>
		''' Resolves stockno to its stcode, then asks the shop for the product with that SKU using a
		''' 10-second timeout; returns Nothing when the shop has no such SKU.
		''' </summary>
		Public Function GetProductWebLink(ddx As MelreDorContext, stockno As Integer) As String
			Dim stcode = ddx.getSQLvalue("select stcode from stmaster where stockno = @stockno", New With {stockno})

			Dim client = GetAPIClient()
			client.TimeOut = New TimeSpan(0, 0, 10)
			Dim product = client.GetProductBySKU(stcode)

			If product Is Nothing Then
				Return Nothing
			End If
			Return product.permalink
		End Function

		''' <summary>
		''' Exports the shop's web items (SQLItemsWhere) as simple products: name, description, category from
		''' the stock group, price at the shop's price level and the stock level. Products are linked to
		''' items through STOCKITEM links and groups to categories through CATEGORY links. With Cleanup on,
		''' linked products whose item is no longer exported are deleted from the shop.
		''' </summary>
		Public Overrides Sub Run(ddx As MelreDorContext)
			Dim c = GetAPIClient()
			ReportProgress(1, "Get Settings")
			Dim pricesIncludeTax = c.GetTaxSetting("woocommerce_prices_include_tax").value = "yes"
			Dim itemLinks = ShopLink.GetLinkLookup(ddx, App.Core_Link_Entitytype.StockItem)
			Dim catLinks = ShopLink.GetLinkLookup(ddx, App.Core_Link_Entitytype.Category)

			ReportProgress(1, "Getting Product List")
			Dim remote = c.GetProductList(Sub(m) ReportProgress(1, $"Getting Product List - {m}"))
			Dim remoteByID = remote.ToDictionary(Function(p) p.id)
			' Cancellation is checked once after the slow product download and again after each
			' item; work already saved stays saved.
			If CancellationRequested Then Return

			Dim categories = c.GetCategoryList()
			Dim items = ddx.List(Of Stock.Stmaster)("select * from stmaster where " & ShopSettings.SQLItemsWhere)
			' Remote IDs saved during this run; the cleanup pass keeps only links whose remote ID
			' is in this set.
			Dim exported As New HashSet(Of Integer)
			Dim i As Integer = 0
			For Each s In items
				i += 1
				ReportTaskProgressNonPerc(items.Count, i, $"Export:{s.stcode}")
				Try
					' Each item gets its own transaction, so one failing item rolls back only its
					' own link changes and the loop goes on.
					ddx.BeginSave()
					Dim lk = itemLinks.GetOrCreateLinkByLocalID(ddx, s.stockno)
					Dim p As Product = Nothing
					Dim rid As Integer
					' An existing product is reused only when the link's remote_id parses and that
					' ID was in the fetched list; a link to a product deleted in the shop
					' therefore leads to a new product and the link is repointed.
					If Integer.TryParse(lk.remote_id, rid) AndAlso remoteByID.ContainsKey(rid) Then p = remoteByID(rid)
					If p Is Nothing Then p = New Product With {.type = "simple"}
					p.sku = s.stcode
					p.name = WordpressStringCleaner(s.description1)
					p.description = WordpressStringCleaner(s.memo)
					p.short_description = WordpressStringCleaner(s.description2)
					p.status = "publish"
					p.manage_stock = True
					' Convert.ToInt32 rounds a fractional available quantity to the nearest whole
					' number.
					p.stock_quantity = Convert.ToInt32(GetLevel(s).Available)
					Dim pl = GetPrice(pricesIncludeTax, s)
					p.regular_price = pl.RegularPrice
					If pl.SpecialActive Then
						p.sale_price = pl.SpecialPrice
						p.date_on_sale_from = AppCore.Utils.datetimeBeginOfDay(pl.special_begin)
						p.date_on_sale_to = AppCore.Utils.datetimeEndOfDay(pl.special_end)
					Else
						p.sale_price = Nothing
						p.date_on_sale_from = Nothing
						p.date_on_sale_to = Nothing
					End If
					If s.groupno.HasValue Then
						p.categories = New List(Of Category) From {New Category With {.id = GetCategoryID(ddx, c, catLinks, categories, s.groupno.Value)}}
					End If
					p.permalink = Nothing
					p.variations = Nothing
					Dim saved = c.AddOrUpdateProduct(p)
					lk.remote_id = saved.id
					ddx.Save(lk)
					exported.Add(saved.id)
					ddx.EndSave()
				Catch ex As Exception
					ddx.RollbackTransaction()
					Exceptions.Add(New InvalidBizException($"{s.stcode}: {ex.Message}", ex))
				End Try
				If CancellationRequested Then Return
			Next

			If ShopSettings.Cleanup Then
				' An item whose export threw in this run is also missing from exported, so with
				' Cleanup on its linked product and link are removed here as well.
				For Each lk In itemLinks.GetList(ddx)
					Dim rid As Integer
					If Not Integer.TryParse(lk.remote_id, rid) OrElse exported.Contains(rid) Then Continue For
					Try
						' The remote delete is attempted only for IDs seen in the fetched list;
						' the link is deleted either way.
						If remoteByID.ContainsKey(rid) Then c.DeleteProduct(rid)
						ddx.Delete(lk)
					Catch ex As Exception
						Exceptions.Add(ex)
					End Try
				Next
			End If
		End Sub

		''' <summary>
		''' The shop category of a stock group: the linked one, else one of the same name, else a new one.
		''' </summary>
		Private Function GetCategoryID(ddx As MelreDorContext, c As WoocommerceAPIClient, catLinks As App.CoreLinkLookup, categories As List(Of Category), groupno As Integer) As Integer
			Dim lk = catLinks.GetOrCreateLinkByLocalID(ddx, groupno)
			Dim rid As Integer
			' A stored link counts only if that category still exists in the fetched list.
			If Integer.TryParse(lk.remote_id, rid) AndAlso categories.Any(Function(x) x.id = rid) Then Return rid
			Dim grp = ddx.Load(Of Stock.Stgroups)(groupno)
			Dim name = WordpressStringCleaner(grp.description)
			' Both sides are HTML-decoded before comparing because the cleaner returns encoded
			' text; "Nuts & Bolts" becomes "Nuts &amp; Bolts", and both decode back to "Nuts &
			' Bolts", then match case-insensitively.
			Dim cat = categories.FirstOrDefault(Function(x) String.Equals(Net.WebUtility.HtmlDecode(x.name), Net.WebUtility.HtmlDecode(name), StringComparison.OrdinalIgnoreCase))
			If cat Is Nothing Then
				cat = c.CreateOrUpdateCategory(New Category With {.name = name})
				' Adding the new category to the shared list lets later groups with the same name
				' find it without creating a duplicate.
				categories.Add(cat)
			End If
			lk.remote_id = cat.id
			ddx.Save(lk)
			Return cat.id
		End Function

		Private Function WordpressStringCleaner(instring As String) As String

			' Null and empty input are returned unchanged.
			If String.IsNullOrEmpty(instring) Then
				Return instring
			End If

			' Decoding first keeps existing entities from being encoded twice; the text is
			' stripped of markup, decoded again, then encoded exactly once.
			instring = Net.WebUtility.HtmlDecode(instring)
			instring = csUtil.CleanHtml(instring)
			instring = csUtil.TextFromHTML(instring)
			instring = Net.WebUtility.HtmlDecode(instring)
			instring = Net.WebUtility.HtmlEncode(instring)
			instring = instring.Replace("–", "-")
			instring = instring.Replace("″", "&quot;")

			Dim punctuations = (instring.Where(Function(a) Char.IsPunctuation(a)).Select(Function(b) b)).ToArray

			' Each double space next to a punctuation mark shrinks to one; the array holds one
			' entry per occurrence, so a mark seen twice gets two passes.
			For Each punc In punctuations
				instring = instring.Replace("  " & punc, " " & punc)
				instring = instring.Replace(punc & "  ", punc & " ")
			Next

			Return instring
		End Function

		Private Function NormalizePayload(variantOb As ProductVariant) As String

			Dim serializedAttributes = DataTransfer.SerializeJson(variantOb, False, True, True)
			Dim deserializedAttributes = DataTransfer.DeSerializeJson(Of ProductVariant)(serializedAttributes)
			serializedAttributes = AppCore.DataTransfer.SerializeJson(deserializedAttributes, False, True, True)
			Return serializedAttributes
		End Function

	End Class


End Namespace
