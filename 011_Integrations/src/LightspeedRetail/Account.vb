Namespace LightspeedRetail
''' <summary>
''' Only these fields are mapped. Newtonsoft ignores other members, such as the defaults block in
''' the sample, by default.
''' </summary>
Public Class Account
    ''' <summary>
    ''' A String in the response. Account converts it with CInt and stores it as AccountID, so a
    ''' non-numeric value throws there.
    ''' </summary>
    Public Property accountID As String
    Public Property name As String
    ''' <summary>
    ''' Kept as raw JSON values and not read anywhere in this client.
    ''' </summary>
    Public Property link As Dictionary(Of String, Object)

End Class
'<Response xmlns="http://api.lightspeedapp.com/namespaces/XSD/1">
' <Account accountID="98114">
'    <defaults>
'      <defaultShopID type="integer">1</defaultShopID>
'      <defaultTaxClassID type="integer">0</defaultTaxClassID>
'      <defaultCurrency>GBP</defaultCurrency>
'      <defaultEmployeeID type="integer">0</defaultEmployeeID>
'    </defaults>
'    <link href="/API/Account/98114" rel="self"/>
'    <link href="/API/Account/98114/Employee" rel="Employee"/>
'    <link href="/API/Account/98114/Client" rel="Client"/>
'    <link href="/API/Account/98114/Category" rel="Category"/>
'    <link href="/API/Account/98114/Customer" rel="Customer"/>
'    <link href="/API/Account/98114/CustomerCreditAccount" rel="CustomerCreditAccount"
'    />
'    <link href="/API/Account/98114/CustomerType" rel="CustomerType"/>
'    <link href="/API/Account/98114/Department" rel="Department"/>
'    <link href="/API/Account/98114/Inventory" rel="Inventory"/>
'    <link href="/API/Account/98114/InventoryCount" rel="InventoryCount"/>
'    <link href="/API/Account/98114/InventoryCountItem" rel="InventoryCountItem"/>
'    <link href="/API/Account/98114/InventoryCountReconcile" rel="InventoryCountReconcile"/>
'    <link href="/API/Account/98114/InventoryTransfer" rel="InventoryTransfer"/>
'    <link href="/API/Account/98114/InventoryTransferCount" rel="InventoryTransferCount"
'    />
'    <link href="/API/Account/98114/InventoryTransferItem" rel="InventoryTransferItem"/>
'    <link href="/API/Account/98114/Item" rel="Item"/>
'    <link href="/API/Account/98114/ItemAttribute" rel="ItemAttribute"/>
'    <link href="/API/Account/98114/ItemAttributeSet" rel="ItemAttributeSet"/>
'    <link href="/API/Account/98114/ItemComponent" rel="ItemComponent"/>
'    <link href="/API/Account/98114/ItemComponentTotals" rel="ItemComponentTotals"/>
'    <link href="/API/Account/98114/ItemImageURL" rel="ItemImageURL"/>
'    <link href="/API/Account/98114/ItemMatrix" rel="ItemMatrix"/>
'    <link href="/API/Account/98114/ItemPriceChangeOperation" rel="ItemPriceChangeOperation"/>
'    <link href="/API/Account/98114/ItemPriceChangeRule" rel="ItemPriceChangeRule"/>
'    <link href="/API/Account/98114/ItemShop" rel="ItemShop"/>
'    <link href="/API/Account/98114/ItemVendorNum" rel="ItemVendorNum"/>
'    <link href="/API/Account/98114/Manufacturer" rel="Manufacturer"/>
'    <link href="/API/Account/98114/MatrixPosition" rel="MatrixPosition"/>
'    <link href="/API/Account/98114/PaymentType" rel="PaymentType"/>
'    <link href="/API/Account/98114/PriceBook" rel="PriceBook"/>
'    <link href="/API/Account/98114/PriceBookEntry" rel="PriceBookEntry"/>
'    <link href="/API/Account/98114/PriceLevel" rel="PriceLevel"/>
'    <link href="/API/Account/98114/Promotion" rel="Promotion"/>
'    <link href="/API/Account/98114/Sale" rel="Sale"/>
'    <link href="/API/Account/98114/SaleLine" rel="SaleLine"/>
'    <link href="/API/Account/98114/SalePayment" rel="SalePayment"/>
'    <link href="/API/Account/98114/Season" rel="Season"/>
'    <link href="/API/Account/98114/Shop" rel="Shop"/>
'    <link href="/API/Account/98114/Tax" rel="Tax"/>
'    <link href="/API/Account/98114/TaxCategory" rel="TaxCategory"/>
'    <link href="/API/Account/98114/TenderType" rel="TenderType"/>
'    <link href="/API/Account/98114/Vendor" rel="Vendor"/>
'    <link href="/API/Account/98114/VendorCompany" rel="VendorCompany"/>
'  </Account>
'</Response>

End Namespace
