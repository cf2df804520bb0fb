' Plain data classes that mirror the JSON shape of an order from the Shopify REST Admin API, with
' property names kept in the API's snake_case. An Order holds its line items and shipping lines as
' typed lists, and both of those share the tax_line class for their tax entries. Fields whose
' content is not modelled are typed as Object, so whatever value a serializer supplies is held as
' is. None of the classes contains logic, so any validation or conversion of these values must
' happen in the code that uses them.
Namespace Shopify.Rest

''' <summary>
''' Root object for one order; its nested lists and address and customer properties carry the rest
''' of the order's data.
''' </summary>
Public Class Order
	''' <summary>
	''' Numeric identifiers are nullable, so an id that was never set stays Nothing instead of
	''' becoming 0.
	''' </summary>
	Public Property id As System.Nullable(Of Long)
	Public Property email As String
	''' <summary>
	''' Object-typed properties accept a value of any shape, so callers must check the runtime type
	''' before using one.
	''' </summary>
	Public Property closed_at As Object
	''' <summary>
	''' Unlike updated_at and processed_at, which stay strings, created_at is a non-nullable
	''' DateTime and reads as DateTime.MinValue if it is never assigned.
	''' </summary>
	Public Property created_at As DateTime
	Public Property updated_at As String
	Public Property number As System.Nullable(Of Long)
	Public Property note As Object
	Public Property token As String
	''' <summary>
	''' Boolean flags are not nullable, so a flag that is never set reads as False.
	''' </summary>
	Public Property test As Boolean
	''' <summary>
	''' Order-level money amounts are kept as strings, so arithmetic on them needs an explicit
	''' parse.
	''' </summary>
	Public Property total_price As String
	Public Property subtotal_price As String
	Public Property total_weight As System.Nullable(Of Long)
	Public Property total_tax As String
	Public Property taxes_included As Boolean
	Public Property currency As String
	Public Property financial_status As String
	Public Property confirmed As Boolean
	Public Property total_discounts As String
	Public Property total_line_items_price As String
	Public Property cart_token As String
	Public Property buyer_accepts_marketing As Boolean
	Public Property name As String
	Public Property referring_site As String
	Public Property landing_site As String
	Public Property cancelled_at As Object
	Public Property cancel_reason As Object
	Public Property checkout_token As String
	Public Property reference As String
	Public Property user_id As Object
	Public Property location_id As Object
	Public Property source_identifier As String
	Public Property source_url As Object
	Public Property processed_at As String
	Public Property device_id As Object
	Public Property phone As String
	Public Property customer_locale As Object
	Public Property app_id As Object
	Public Property browser_ip As String
	Public Property landing_site_ref As String
	Public Property order_number As System.Nullable(Of Long)
	''' <summary>
	''' Each list starts as an empty list on a new instance, so code can append without a Nothing
	''' check until something assigns Nothing.
	''' </summary>
	Public Property discount_applications As List(Of discount_application) = New List(Of discount_application)()
	Public Property discount_codes As List(Of discount_code) = New List(Of discount_code)()
	Public Property note_attributes As List(Of Object) = New List(Of Object)()
	Public Property payment_gateway_names As List(Of Object) = New List(Of Object)()
	Public Property checkout_id As System.Nullable(Of Long)
	Public Property source_name As String
	Public Property fulfillment_status As Object
	Public Property tax_lines As List(Of Object) = New List(Of Object)()
	Public Property tags As String
	Public Property contact_email As String
	Public Property order_status_url As String
	Public Property presentment_currency As String
	Public Property total_line_items_price_set As Object
	Public Property total_discounts_set As Object
	Public Property total_shipping_price_set As Object
	Public Property subtotal_price_set As Object
	Public Property total_price_set As Object
	Public Property total_tax_set As Object
	Public Property total_tip_received As String
	Public Property original_total_duties_set As Object
	Public Property current_total_duties_set As Object
	Public Property admin_graphql_api_id As String
	Public Property shipping_lines As List(Of shipping_line) = New List(Of shipping_line)()
	''' <summary>
	''' Billing and shipping addresses share the shipping_address type.
	''' </summary>
	Public Property billing_address As shipping_address
	Public Property shipping_address As shipping_address
	Public Property client_details As Object
	Public Property customer As customer
	Public Property line_items As List(Of line_item) = New List(Of line_item)()
	Public Property fulfillments As List(Of Object) = New List(Of Object)()
	Public Property refunds As List(Of Object) = New List(Of Object)()
End Class

''' <summary>
''' One product entry within an order, with its own discounts, duties and per-line tax entries.
''' </summary>
Public Class line_item
	Public Property id As System.Nullable(Of Long)
	Public Property variant_id As System.Nullable(Of Long)
	Public Property title As String
	Public Property quantity As System.Nullable(Of Long)
	Public Property current_quantity As System.Nullable(Of Long)
	Public Property sku As String
	Public Property variant_title As String
	Public Property vendor As Object
	Public Property fulfillment_service As String
	Public Property product_id As System.Nullable(Of Long)
	Public Property requires_shipping As Boolean
	Public Property taxable As Boolean
	Public Property gift_card As Boolean
	Public Property name As String
	Public Property variant_inventory_management As String
	''' <summary>
	''' The brackets only escape the identifier, so the property is still named properties.
	''' </summary>
	Public Property [properties] As List(Of Object) = New List(Of Object)()
	Public Property product_exists As Boolean
	Public Property fulfillable_quantity As System.Nullable(Of Long)
	Public Property grams As System.Nullable(Of Long)
	''' <summary>
	''' Here price and total_discount are nullable Decimal values, unlike the string amounts on
	''' Order, tax_line and shipping_line.
	''' </summary>
	Public Property price As System.Nullable(Of Decimal)
	Public Property total_discount As System.Nullable(Of Decimal)
	Public Property fulfillment_status As Object
	Public Property price_set As Object
	Public Property total_discount_set As Object
	Public Property discount_allocations As List(Of discount_allocation) = New List(Of discount_allocation)()
	Public Property duties As List(Of Object) = New List(Of Object)()
	Public Property admin_graphql_api_id As String
	Public Property tax_lines As List(Of tax_line) = New List(Of tax_line)()
End Class

''' <summary>
''' Tax entry shared by line_item and shipping_line: rate is a nullable Decimal while price stays a
''' string.
''' </summary>
Public Class tax_line
	Public Property title As String
	Public Property price As String
	Public Property rate As System.Nullable(Of Decimal)
	Public Property price_set As Object
End Class

''' <summary>
''' One shipping charge on an order, with its own tax entries.
''' </summary>
Public Class shipping_line
	Public Property id As System.Nullable(Of Long)
	Public Property title As String
	Public Property price As String
	Public Property code As String
	Public Property source As String
	Public Property phone As Object
	Public Property requested_fulfillment_service_id As Object
	Public Property carrier_identifier As Object
	Public Property discounted_price As String
	Public Property price_set As Object
	Public Property discounted_price_set As Object
	''' <summary>
	''' Unlike line_item, this list is untyped, so its entries come back as Object.
	''' </summary>
	Public Property discount_allocations As List(Of Object) = New List(Of Object)()
	Public Property tax_lines As List(Of tax_line) = New List(Of tax_line)()
End Class

End Namespace
