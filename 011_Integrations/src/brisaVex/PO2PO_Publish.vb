' Sends purchase orders marked ready for brisaVex to the po2po endpoint, addressed by their
' brisaVex customer number and authenticated with the configured publish key. Orders already
' recorded in Core_Brisavex_Publish under the PurchaseOrder entity type are left out. A row is
' written after each successful POST, so an order is sent once. After recording it, a timestamped
' line is appended to the order's internal note and the order is saved. Nothing runs when the key
' setting is empty.
Imports System.ServiceModel
Imports System.Runtime.Serialization
Imports melredor.App
Imports melredor.DD
Imports melredor.Stock

Namespace brisaVex
''' <summary>
''' The contract names set the XML element names on the wire: purchaseorder as the root and item for
''' each line.
''' </summary>
<DataContract(Name:="purchaseorder", Namespace:="")> _
Public Class PurchaseOrderPayload
    <DataMember> Public Property orderno As String
    <DataMember> Public Property customerno As Int32
    <DataMember> Public Property note As String
    <DataMember> Public Property suppliercode As String
    <DataContract(Name:="item", Namespace:="")> _
    Public Class Item
        <DataMember> Public Property itemcode As String
        <DataMember> Public Property quantity As Decimal
    End Class
    <DataMember> Public Property items As New List(Of Item)
End Class
Public Class PO2PO_Publish
    Inherits melredor.MaintenanceBase
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "PO2PO Publish"
        End Get
    End Property
    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        Dim progressor As New Progressor(Me)
        Dim etype = Core_Brisavex_Entitytype.PurchaseOrder(ddx)


        Dim apikey = ddx.Config.getConfigStr("brisavex.publish.apikey")
        If String.IsNullOrEmpty(apikey) Then Return

        Dim client As New brisaVexClient
        client.setAuth(apikey, apikey)

        Dim orderList = ddx.getSQLScalarValuesInteger("select ORDERNO from st_order where is_brisavex_ready=1 AND brisavex_customerno is not null", Nothing)
        Dim localSyncList = ddx.getSQLScalarValuesInteger("select local_id from Core_Brisavex_Publish where entityno=@entityno", New With {.entityno = etype.entityno})
        ' Removes orders already sent; the published list is read once before the loop, e.g. ready
        ' orders 5 and 6 with 5 recorded leave only 6.
        orderList.RemoveAll(AddressOf localSyncList.Contains)

        progressor.BeginLevel(Nothing)
        progressor.Add(orderList.Count)
        For Each order_no In orderList
            progressor.StepOne("")
            Dim ord = ddx.Load(Of St_Order)(order_no)
            ord.Details.Load()


            Dim payload As New PurchaseOrderPayload
            payload.orderno = order_no
            ' The query above guarantees brisavex_customerno is set.
            payload.customerno = ord.brisavex_customerno
            ' The note joins a supplier line and the order note with line breaks, e.g. supplier
            ' Acme and note Rush give Supplier:Acme followed by Rush on the next line; with
            ' neither, it is empty.
            Dim notes As New List(Of String)
            If ord.supplierno IsNot Nothing Then
                ord.loadSupplier()
                notes.Add(String.Format("Supplier:{0} ", ord.Supplier.nametrading))
                ' suppliercode is set only when the order has a supplier; otherwise it stays
                ' Nothing.
                payload.suppliercode = ord.Supplier.crcode
            End If
            If Not String.IsNullOrEmpty(ord.note) Then notes.Add(ord.note)
            payload.note = String.Join(vbNewLine, notes.ToArray)

            For Each ldetail In ord.Details
                Dim nItem As New PurchaseOrderPayload.Item
                ' Unlike order publishing, items here carry the local stock code.
                nItem.itemcode = ldetail.StCode
                nItem.quantity = ldetail.quantity
                payload.items.Add(nItem)
            Next

            Dim serializer As New ServiceStack.Text.XmlSerializer
            Dim xmlstr = serializer.SerializeToString(Of PurchaseOrderPayload)(payload)
            Try
                client.WebPost(client.BuildURL({"po2po"}), xmlstr)

            Catch ex As RestWebException
                ' A 401 gets a note that the key is not published remotely; any failure skips both
                ' the publish row and the note update, so the order is retried.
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

            ' The order is recorded before its note is updated, so it is not sent again even if
            ' saving the order below fails.
            Dim row As New Core_Brisavex_Publish
            row.entityno = etype.entityno
            row.local_id = order_no
            ddx.Save(row)

            Dim msgs As New List(Of String)
            ' Existing internal note text is kept, and the send time is appended on a new line.
            If Not String.IsNullOrWhiteSpace(ord.internalnote) Then msgs.Add(ord.internalnote)
            msgs.Add(String.Format("Sent via brisaVex to branch at {0}", Date.Now))
            ord.internalnote = String.Join(vbNewLine, msgs.ToArray)
            ddx.Save(ord)
            If CancellationRequested Then Exit Sub
        Next
        progressor.EndLevel()


    End Sub
End Class
End Namespace
