' Shared functions turn fixed entity names, and for one overload a name ending in a creditor
' number, into entity type rows. Each passes ddx.Cacher a lambda that calls byName, together with
' a key array. byName runs a case-insensitive query on the name column and saves a new row when
' nothing matches. Keys come in two shapes: a single string joining the class name and the entity
' name with a colon, or a two-element array of those same two strings. Because a missing row is
' created on first use, any of these calls may write to the database.
Namespace App
    ''' <summary>
    ''' Each shared function returns the entity type row for one fixed name, or for a supplier's
    ''' own name. The row is looked up once through the context cache and created if it does not
    ''' exist yet.
    ''' </summary>
    Public Class Core_Brisavex_Entitytype
        Inherits DD.App.Core_Brisavex_Entitytype
        Public Shared Function Order(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            ' The lambda runs byName only when ddx.Cacher invokes it. The text after the colon
            ' repeats the entity name exactly, as every colon-style key in this class does.
            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "order"), {"Core_Brisavex_Entitytype:order"})
        End Function

        Public Shared Function PurchaseOrder(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "purchaseorder"), {"Core_Brisavex_Entitytype:purchaseorder"})
        End Function
        Public Shared Function PriceContract(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "pricecontract"), {"Core_Brisavex_Entitytype:pricecontract"})
        End Function
        Public Shared Function Pricelist(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "pricelist"), {"Core_Brisavex_Entitytype:pricelist"})
        End Function
        Public Shared Function BrisaVexPricelistItem(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "brisavex.pricelist.item"), {"Core_Brisavex_Entitytype:brisavex.pricelist.item"})
        End Function
        Public Shared Function BrisaVexSalesDataDateExportedFor(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            ' Without a creditor number this names one shared row, separate from the per-supplier
            ' rows made by the overload below.
            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "brisavex.sales.sent.date"), {"Core_Brisavex_Entitytype:brisavex.sales.sent.date"})
        End Function
        ''' <summary>
        ''' The days of sales data sent to one supplier, kept apart from those of other suppliers
        ''' and of head office.
        ''' </summary>
        Public Shared Function BrisaVexSalesDataDateExportedFor(ddx As MelreDorContext, creditorno As Integer) As App.Core_Brisavex_Entitytype

            ' The creditor number is appended with &, so its decimal text becomes part of both the
            ' name and the key. For example, creditorno 1234 gives the name
            ' brisavex.sales.sent.date.1234 and the key
            ' Core_Brisavex_Entitytype:brisavex.sales.sent.date.1234. Each distinct number
            ' therefore gets its own row, and 0 gives brisavex.sales.sent.date.0, which still
            ' differs from the parameterless name.
            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "brisavex.sales.sent.date." & creditorno), {"Core_Brisavex_Entitytype:brisavex.sales.sent.date." & creditorno})
        End Function


        Public Shared Function ZallevikDatesExportedFor(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            ' This key is two strings, the class name and the entity name, instead of one
            ' colon-joined string. The other export-date entries and both Michelin entries use the
            ' same two-part shape.
            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "zallevik.dates.exported"), {"Core_Brisavex_Entitytype", "zallevik.dates.exported"})
        End Function

        Public Shared Function NordeNorDatesExportedFor(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "nordenor.dates.exported"), {"Core_Brisavex_Entitytype", "nordenor.dates.exported"})
        End Function


        Public Shared Function DunlopZoneDatesExportedFor(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "dunlopzone.dates.exported"), {"Core_Brisavex_Entitytype", "dunlopzone.dates.exported"})
        End Function


        Public Shared Function WooCommerceOrderImport(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "woocommerce.order.import"), {"Core_Brisavex_Entitytype:woocommerce.order.import"})
        End Function
        Public Shared Function AmeSysTransaction(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "amesys.transaction"), {"Core_Brisavex_Entitytype:amesys.transaction"})
        End Function
        Public Shared Function AmethystXMLTCPTransaction(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "amethyst.xmltcp.transaction"), {"Core_Brisavex_Entitytype:amethyst.xmltcp.transaction"})
        End Function
        Public Shared Function MasterfuelTransaction(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "masterfuel.transaction"), {"Core_Brisavex_Entitytype:masterfuel.transaction"})
        End Function

        Public Shared Function MichelinSalesReport_SentDate(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "michelin.salesreport.sent.date"), {"Core_Brisavex_Entitytype", "michelin.salesreport.sent.date"})
        End Function

        Public Shared Function MichelinCustomerReport_SentDate(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "michelin.customerreport.sent.date"), {"Core_Brisavex_Entitytype", "michelin.customerreport.sent.date"})
        End Function

        Public Shared Function BlueLabelAeon1Transaction(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "bluelabel.aeon.1.transaction"), {"Core_Brisavex_Entitytype:bluelabel.aeon.1.transaction"})
        End Function

        Public Shared Function BlueLabelAeon1Transaction_Electricity(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "bluelabel.aeon.1.transaction.electricity"), {"Core_Brisavex_Entitytype:bluelabel.aeon.1.transaction.electricity"})
        End Function


        Public Shared Function Freshdesk_SalesOrderTicket(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "freshdesk.ticket.salesorder"), {"Core_Brisavex_Entitytype:freshdesk.ticket.salesorder"})
        End Function

        Public Shared Function Freshdesk_NewCustomerTicket(ddx As MelreDorContext) As App.Core_Brisavex_Entitytype

            Return ddx.Cacher(Function() Core_Brisavex_Entitytype.byName(ddx, "freshdesk.ticket.newcustomer"), {"Core_Brisavex_Entitytype:freshdesk.ticket.newcustomer"})
        End Function


        ''' <summary>
        ''' Returns the row whose name matches the argument ignoring case, creating it when absent.
        ''' Code outside this class reaches it only through the cached functions above.
        ''' </summary>
        Private Shared Function byName(ddx As MelreDorContext, name As String) As App.Core_Brisavex_Entitytype

            Dim dq As New MelreDorQuery(Of App.Core_Brisavex_Entitytype)(ddx)
            dq.addWhereStringInsensitive("name", name)
            dq.Run()
            ' With no match, a new row is built with the name exactly as passed, which is lower
            ' case for every caller here. It is saved before it is returned so that later queries
            ' find it.
            If dq.List.Count = 0 Then
                Dim m As New Core_Brisavex_Entitytype
                m.name = name
                ddx.Save(m)
                Return m
            Else
                ' If several rows match, for example order and ORDER, the first one in the query's
                ' list is returned.
                Return dq.List(0)
            End If
        End Function
    End Class
End Namespace
