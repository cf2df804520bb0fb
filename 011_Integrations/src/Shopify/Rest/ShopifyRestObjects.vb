' Plain data classes for a shop, products with their variants, locations and inventory levels;
' they only hold values and have no methods. Product keeps its variants as a typed list of
' ProductVariant, while options, images and presentment prices stay untyped Object lists.
' Timestamps are kept as strings and never parsed, so any date handling falls to the code that
' reads them.
Namespace Shopify.Rest
	Public Class Shop

		''' <summary>
		''' Declared with no As clause, so this property is Object and takes whatever value is
		''' assigned; the same holds for taxes_included, source, google_apps_login_enabled and
		''' google_apps_domain.
		''' </summary>
		Public Property tax_shipping
		Public Property domain As String
		Public Property money_format As String
		Public Property updated_at As String
		Public Property requires_extra_payments_agreement As Boolean
		Public Property taxes_included
		Public Property currency As String
		Public Property money_with_currency_format As String
		Public Property country_code As String
		Public Property timezone As String
		Public Property checkout_api_supported As Boolean
		Public Property primary_locale As String
		Public Property shop_owner As String
		Public Property setup_required As Boolean
		Public Property id As Long
		Public Property plan_display_name As String
		Public Property city As String
		Public Property password_enabled As Boolean
		Public Property zip As String
		Public Property pre_launch_enabled As Boolean
		Public Property iana_timezone As String
		Public Property source
		Public Property force_ssl As Boolean
		Public Property country_name As String
		Public Property primary_location_id As Long
		Public Property plan_name As String
		Public Property email As String
		Public Property weight_unit As String
		Public Property province As String
		Public Property eligible_for_payments As Boolean
		Public Property customer_email As String
		Public Property address1 As String
		Public Property address2 As String
		Public Property has_storefront As Boolean
		Public Property phone As String
		Public Property visitor_tracking_consent_preference As String
		Public Property money_in_emails_format As String
		''' <summary>
		''' Starts as an empty list rather than Nothing, so readers can loop or Add without a null
		''' check unless Nothing is assigned later.
		''' </summary>
		Public Property enabled_presentment_currencies As New List(Of Object)
		Public Property multi_location_enabled As Boolean
		Public Property google_apps_login_enabled
		Public Property money_with_currency_in_emails_format As String
		Public Property province_code As String
		Public Property name As String
		''' <summary>
		''' Not nullable, so an unset coordinate reads as 0 and cannot be told apart from a real
		''' zero; longitude behaves the same.
		''' </summary>
		Public Property latitude As Decimal
		Public Property country As String
		Public Property created_at As String
		Public Property has_discounts As Boolean
		Public Property longitude As Decimal
		Public Property finances As Boolean
		Public Property county_taxes As Boolean
		Public Property has_gift_cards As Boolean
		Public Property google_apps_domain
		Public Property cookie_consent_level As String
		Public Property myshopify_domain As String
		Public Property eligible_for_card_reader_giveaway As Boolean

	End Class

	Public Class Product
		''' <summary>
		''' Nullable, so a product with no id yet holds Nothing instead of 0; for example, a new
		''' Product has id Nothing, title Nothing and an empty variants list.
		''' </summary>
		Public Property id As Long?
		Public Property title As String
		Public Property body_html As String
		Public Property vendor As String
		Public Property product_type As String
		Public Property created_at As String
		Public Property handle As String
		Public Property updated_at As String
		Public Property published_at As String
		Public Property template_suffix As Object
		Public Property published_scope As String
		Public Property tags As String
		Public Property admin_graphql_api_id As String
		''' <summary>
		''' The only strongly typed collection in Product; each entry is a ProductVariant, whose
		''' product_id is a nullable Long like this class's id.
		''' </summary>
		Public Property variants As New List(Of ProductVariant)
		Public Property options As New List(Of Object)
		Public Property images As New List(Of Object)
		Public Property image As Object
		Public Property status As String

	End Class

	Public Class ProductVariant

		Public Property id As Long?
		Public Property product_id As Long?
		Public Property title As String
		Public Property price As Decimal
		Public Property sku As String
		Public Property position As Long
		Public Property inventory_policy As String
		''' <summary>
		''' Nullable unlike price, so a missing compare-at price stays Nothing while an unset price
		''' reads as 0.
		''' </summary>
		Public Property compare_at_price As Decimal?
		Public Property fulfillment_service As String
		Public Property inventory_management As String
		Public Property option1 As String
		Public Property option2 As Object
		Public Property option3 As Object
		Public Property created_at As String
		Public Property updated_at As String
		Public Property taxable As Boolean
		Public Property barcode As Object
		Public Property grams As Long
		Public Property image_id As Object
		Public Property weight As Decimal
		Public Property weight_unit As String
		''' <summary>
		''' Nullable here but a plain Long in Inventory_Level, so copying it across needs a HasValue
		''' check, because reading Value on Nothing throws.
		''' </summary>
		Public Property inventory_item_id As Long?
		Public Property inventory_quantity As Long
		Public Property old_inventory_quantity As Long
		Public Property requires_shipping As Boolean
		Public Property admin_graphql_api_id As String
		Public Property presentment_prices As New List(Of Object)

	End Class

	Public Class Location

		Public Property id As Long?
		Public Property name As String
		''' <summary>
		''' The address fields are Object rather than String, so they may hold Nothing or another
		''' type and need converting before they are used as text.
		''' </summary>
		Public Property address1 As Object
		Public Property address2 As Object
		Public Property city As Object
		Public Property zip As Object
		Public Property province As Object
		Public Property country As String
		Public Property phone As Object
		Public Property created_at As String
		Public Property updated_at As String
		Public Property country_code As String
		Public Property country_name As String
		Public Property province_code As Object
		Public Property legacy As Boolean
		Public Property active As Boolean
		Public Property admin_graphql_api_id As String

	End Class

	''' <summary>
	''' Pairs one inventory item id with one location id, with the count held in available.
	''' </summary>
	Public Class Inventory_Level

		Public Property inventory_item_id As Long
		Public Property location_id As Long
		''' <summary>
		''' Nullable, so an unknown count stays Nothing instead of reading as 0.
		''' </summary>
		Public Property available As Long?
		Public Property updated_at As String
		Public Property admin_graphql_api_id As String

	End Class


End Namespace
