' Plain data shapes for Shopify REST checkout payloads (addresses, customer, discount codes,
' applications and allocations), whose read/write properties keep the API's snake_case field
' names. Only shipping_address has behaviour: asLines turns one address into a multi-line text
' block. The classes share no state and need no particular call order.
Namespace Shopify.Rest
Public Class shipping_address
    Public Property first_name As String
    Public Property address1 As String
    Public Property phone As String
    Public Property city As String
    Public Property zip As String
    Public Property province As String
    Public Property country As String
    Public Property last_name As String
    Public Property address2 As String
    Public Property company As Object
    Public Property latitude As Decimal?
    Public Property longitude As Decimal?
    Public Property name As String
    Public Property country_code As String
    Public Property province_code As String

    ''' <summary>
    ''' Lines are built in a fixed order: name, both street lines, city, province, country, zip,
    ''' then coordinates. Phone, company, name and the code fields are never included.
    ''' </summary>
    Public Function asLines() As String
        Dim l As New List(Of String)
        With l
            ' The helper drops only Nothing or empty strings, so missing parts leave no blank
            ' lines.
            Dim sa = Sub(n As String)
                         If Not String.IsNullOrEmpty(n) Then
                             .Add(n)
                         End If
                     End Sub
            ' The formatted name is never empty. With both names Nothing it yields " " and still
            ' adds a line.
            sa(String.Format("{0} {1}", first_name, last_name))
            sa(address1)
            sa(address2)
            sa(city)
            sa(province)
            sa(country)
            sa(zip)
            ' This line is likewise always added. With no coordinates it reads "Long/Lat:,", while
            ' longitude 1.5 and latitude 2 give "Long/Lat:1.5,2", with longitude first.
            sa((String.Format("Long/Lat:{0},{1}", longitude, latitude)))
        End With
        ' The lines are joined with vbNewLine, with no trailing separator.
        Return String.Join(vbNewLine, l.ToArray)

    End Function
End Class

''' <summary>
''' Has the same fields as shipping_address but no formatting method.
''' </summary>
Public Class billing_address
    Public Property first_name As String
    Public Property address1 As String
    Public Property phone As String
    Public Property city As String
    Public Property zip As String
    Public Property province As String
    Public Property country As String
    Public Property last_name As String
    Public Property address2 As String
    Public Property company As Object
    Public Property latitude As Decimal?
    Public Property longitude As Decimal?
    Public Property name As String
    Public Property country_code As String
    Public Property province_code As String
End Class

Public Class customer
    Public Property id As Long?
    Public Property email As String
    Public Property accepts_marketing As Boolean
    Public Property created_at As String
    Public Property updated_at As String
    Public Property first_name As String
    Public Property last_name As String
    Public Property state As String
    Public Property note As Object
    Public Property verified_email As Boolean
    Public Property multipass_identifier As Object
    Public Property tax_exempt As Boolean
    Public Property phone As String
    Public Property tags As String
    Public Property currency As String
    Public Property accepts_marketing_updated_at As String
    Public Property marketing_opt_in_level As Object
    ''' <summary>
    ''' Starts as an empty list rather than Nothing.
    ''' </summary>
    Public Property tax_exemptions As New List(Of Object)
    Public Property admin_graphql_api_id As String
    Public Property default_address As Object
End Class

Public Class discount_code
    Public Property code As String
    ''' <summary>
    ''' The amount is kept as text; nothing here parses it as a number.
    ''' </summary>
    Public Property amount As String
    Public Property type As String
End Class

Public Class discount_application
    Public Property type As String
    Public Property value As String
    Public Property value_type As String
    Public Property allocation_method As String
    Public Property target_selection As String
    Public Property target_type As String
    Public Property description As String
    Public Property title As String
End Class

Public Class discount_allocation
    Public Property amount As String
    Public Property discount_application_index As Long?
    Public Property amount_set As Object
End Class
End Namespace
