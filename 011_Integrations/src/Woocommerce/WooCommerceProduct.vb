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

		Sub New(s As Integrations.Settings, sl As App.Core_Link_Main)
			mybase.New(s, sl)
		End Sub

		''' <summary>
		''' Looks the product up by its stock code as SKU; returns Nothing when the shop has no
		''' match.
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

		Private Function WordpressStringCleaner(instring As String) As String

			If String.IsNullOrEmpty(instring) Then
				Return instring
			End If

			' Decode first so escaped tags become real markup before stripping; the later
			' decode-then-encode leaves the text encoded exactly once.
			instring = Net.WebUtility.HtmlDecode(instring)
			instring = csUtil.CleanHtml(instring)
			instring = csUtil.TextFromHTML(instring)
			instring = Net.WebUtility.HtmlDecode(instring)
			instring = Net.WebUtility.HtmlEncode(instring)
			instring = instring.Replace("–", "-")
			instring = instring.Replace("″", "&quot;")

			Dim punctuations = (instring.Where(Function(a) Char.IsPunctuation(a)).Select(Function(b) b)).ToArray

			' Collapses a double space before or after each punctuation character to one.
			For Each punc In punctuations
				instring = instring.Replace("  " & punc, " " & punc)
				instring = instring.Replace(punc & "  ", punc & " ")
			Next

			Return instring
		End Function

		Private Function NormalizePayload(variantOb As ProductVariant) As String

			' Round-trips through ProductVariant, so the output holds only what that type
			' deserializes.
			Dim serializedAttributes = DataTransfer.SerializeJson(variantOb, False, True, True)
			Dim deserializedAttributes = DataTransfer.DeSerializeJson(Of ProductVariant)(serializedAttributes)
			serializedAttributes = AppCore.DataTransfer.SerializeJson(deserializedAttributes, False, True, True)
			Return serializedAttributes
		End Function

	End Class


End Namespace
