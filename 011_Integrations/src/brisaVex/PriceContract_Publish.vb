' Pushes selected price contracts to brisaVex, skipping any whose content already matches what the
' server reports. Run reads the publish API key from config and returns at once if it is empty.
' Otherwise it opens one save scope for the whole run and queries every contract with
' brisavex_export = 1. It then builds a payload for each with generatePayload and passes it to
' UploadPayload. Cancellation or an upload exception rolls the scope back and ends the run, so
' EndSave is reached only after every contract has been handled.
Imports Integrations.brisaVex
Imports Integrations.siWebRestClient
Imports ServiceStack.Text
Imports csharpworkarounds
Namespace brisaVex
''' <summary>
''' Publishes every price contract with brisavex_export = 1 to brisaVex as gzipped XML, one URL per
''' contract number.
''' </summary>
Public Class PriceContract_Publish
    Inherits melredor.MaintenanceBase



    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Price Contract Publish"
        End Get
    End Property

    Private Function generatePayload(ddx As melredor.MelreDorContext, ps As Progressor, pricecontractno As Integer) As PriceContract_Payload
        Dim result As New PriceContract_Payload

        Dim j = ddx.Load(Of melredor.Customer.Db_Price_Contract)(pricecontractno)
        j.Details.Load()

        j.LoadDescriptions(ddx)

        result.name = j.name
        result.pricecontractno = pricecontractno


        ps.BeginLevel()
        ps.Add(j.Details.Count)


        For Each detail In j.Details
            Dim item As New PriceContract_Payload.Item()
            item.stockno = detail.stockno
            ' Invalid XML characters are stripped from the item code so the serialized payload
            ' stays well-formed.
            item.code = csUtil.CleanInvalidXmlChars(detail.ItemCode)
            item.unitprice_inc = detail.unitprice_inc
            item.unitprice_exc = detail.unitprice_exc
            item.discount_perc = detail.discount_perc

            result.items.Add(item)

            ps.StepOne("Item")

            ' On cancellation the rollback happens here and Nothing is returned; Run sees the same
            ' flag and, because p is Nothing, does not roll back a second time.
            If CancellationRequested Then
                ddx.RollbackTransaction()
                Return Nothing
            End If
        Next

        ps.EndLevel()

        result.count = result.items.Count
        result.generated = DateTime.Now

        Return result
    End Function
    Private Function UploadPayload(url As String, ps As Progressor, rest As brisaVexClient, payload As PriceContract_Payload) As Boolean
        Dim xml As String = XmlSerializer.SerializeToString(payload)
        Dim lcl_MD5 As String = AppCore.Utils.MD5stringUTF8(xml)
        Dim r As New siWebResponse()
        ' A RestWebException from the HEAD request is swallowed, leaving r as a newly constructed
        ' siWebResponse, and the upload then goes ahead unless its ETag equals the hash.
        Try
            r = rest.WebHead(url)
        Catch ex As RestWebException
        End Try

        ' The MD5 is taken over the uncompressed UTF-8 XML, not the gzip bytes that are sent.
        If (lcl_MD5 = r.ETag) Then
            ps.StepZero("Upload:Same version on server skipping")
        Else
            Dim gz() As Byte = AppCore.Utils.GZipCompress(System.Text.Encoding.UTF8.GetBytes(xml))

            Dim result As String = rest.WebRequestWithProgressBytes(url, "POST", gz, "application/x-gzip")
        End If

        Return True
    End Function

    Public Overrides Sub Run(ddx As melredor.MelreDorContext)

        Dim apikey As String = ddx.Config.getConfigStr("brisavex.publish.apikey", True)

        If String.IsNullOrEmpty(apikey) Then
            Return
        End If


        ddx.BeginSave()

        Dim ps As New Progressor(Me)
        ps.Add(6)
        ps.StepOne("Getting Data")

        Dim rest As New brisaVexClient()
        rest.setAuth(apikey, apikey)
        ' Status messages from the upload are forwarded into the current progress level.
        AddHandler rest.Progress, Sub(Perc As Integer, Status As String)
                                      ps.StepZero(Status)

                                  End Sub

        ps.StepOne("Generate")

        Dim items = ddx.getSQLScalarValuesInteger("select pricecontractno from Db_Price_Contract WHERE brisavex_export = 1")

        For Each pricecontractno In items
            Dim p = generatePayload(ddx, ps, pricecontractno)

            If CancellationRequested Then
                ' A non-Nothing p means cancellation came after the payload was built, so
                ' generatePayload has not rolled back yet.
                If p IsNot Nothing Then ddx.RollbackTransaction()
                Return
            End If
            Try
                If Not UploadPayload(rest.BuildURL("pricecontract", pricecontractno), ps, rest, p) Then
                    ddx.RollbackTransaction()
                    Return
                End If
            Catch
                ' An exception from the upload rolls back the run-wide save scope before being
                ' rethrown, so EndSave is never reached.
                ddx.RollbackTransaction()
                Throw
            End Try
        Next

        ddx.EndSave()

    End Sub

End Class
End Namespace
