' Sends open purchase orders for each brisaVex-enabled supplier to the remote service, using that
' supplier's own API key. It selects orders that are ordered but have not arrived in full or in
' part. It drops any order already listed in Core_Brisavex_Publish for the Order entity type. A
' Core_Brisavex_Publish row is saved only after a successful POST, so each order is sent once; a
' failed post writes no row, and the order is retried on the next run.
Imports System.ServiceModel
Imports System.Runtime.Serialization

Imports melredor.App
Imports melredor.Stock
Imports melredor.DD

Namespace brisaVex

''' <summary>
''' The contract names fix the XML element names, and Order_Subscribe reads this same type back, so
''' renaming a member changes both ends.
''' </summary>
<DataContract(Name:="order", Namespace:="")> _
Public Class OrderPayload
    <DataMember> Public Property orderno As String
    <DataContract(Name:="item", Namespace:="")> _
    Public Class Item
        <DataMember> Public Property itemcode As String
        <DataMember> Public Property quantity As Decimal
    End Class
    <DataMember> Public Property items As New List(Of Item)
End Class
Public Class Order_Publish
    Inherits melredor.MaintenanceBase
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Order Publish"
        End Get
    End Property
    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        Dim progressor As New Progressor(Me)
        Dim etype = melredor.App.Core_Brisavex_Entitytype.Order(ddx)

        Dim qu As New melredor.MelreDorQuery(Of melredor.Supplier.Crmaster)(ddx)
        qu.AddWhere("brisavex_enable", True)
        qu.Run()

        progressor.Add(qu.List.Count)
        For Each cr In qu.List

            Dim client As New brisaVexClient
            ' The client is rebuilt for each supplier because the key comes from the supplier
            ' record, not from configuration.
            client.setAuth(cr.brisavex_apikey, cr.brisavex_apikey)


            Dim orderList = ddx.getSQLScalarValuesInteger("select ORDERNO from st_order where IS_ORDERED=1 and IS_ARRIVED=0 and IS_ARRIVED_PARTIAL=0 AND SUPPLIERNO=@supplierno", New With {.supplierno = cr.creditorno})
            Dim localSyncList = ddx.getSQLScalarValuesInteger("select local_id from Core_Brisavex_Publish where entityno=@entityno", New With {.entityno = etype.entityno})
            ' Drops every order number already published, e.g. open orders 10, 11 and 12 with 11
            ' recorded leave 10 and 12.
            orderList.RemoveAll(AddressOf localSyncList.Contains)

            progressor.BeginLevel(Nothing)
            progressor.Add(orderList.Count)
            For Each order_no In orderList
                Dim ord = ddx.Load(Of St_Order)(order_no)
                ord.Details.Load()


                Dim payload As New OrderPayload
                payload.orderno = order_no
                For Each ldetail In ord.Details
                    Dim nItem As New OrderPayload.Item
                    ' Items are identified by the supplier's code for the product, not by the
                    ' local stock code.
                    nItem.itemcode = ldetail.SupplierCode
                    nItem.quantity = ldetail.quantity
                    payload.items.Add(nItem)
                Next
                Dim serializer As New ServiceStack.Text.XmlSerializer
                Dim xmlstr = serializer.SerializeToString(Of OrderPayload)(payload)
                Try
                    client.WebPost(client.BuildURL({etype.name}), xmlstr)

                Catch ex As RestWebException
                    ' A 401 is wrapped with a note that the key is not published on the remote
                    ' side; in every failure case Continue For skips saving the publish row.
                    If ex.statuscode = Net.HttpStatusCode.Unauthorized Then
                        Dim myEx As New RestWebException(ex, "API key used not published" & vbNewLine)
                        Exceptions.Add(myEx)
                    Else
                        Exceptions.Add(ex)
                    End If
                    Continue For
                Catch ex As Exception
                    Exceptions.Add(ex)
                    Continue For
                End Try

                Dim row As New Core_Brisavex_Publish
                row.entityno = etype.entityno
                row.local_id = order_no
                ddx.Save(row)

                progressor.StepOne("")
                ' Cancellation is checked only after an order has been recorded, so cancelling
                ' never leaves a sent order without its publish row.
                If CancellationRequested Then Exit Sub
            Next
            progressor.EndLevel()
            progressor.StepOne("")
        Next

    End Sub
End Class
End Namespace
