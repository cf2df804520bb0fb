' Pushes local stock features and their values to a Prestashop web service as product_features and
' product_feature_values XML resources. Two link mappers pair local keys with remote IDs and are
' shared by Setup, Run and Cleanup. Run prunes stale mappings, then sends each feature and uses
' the remote feature ID it gets back as id_feature for that feature's values. So within Run, a
' feature's mapping must be filled by AddUpdateXML before its values can be sent.
Imports melredor

Namespace Prestashop
Public Class PrestashopProductFeature
    Inherits WSItemBase

    ''' <summary>
    ''' Keyed by stockfeatureno, holding the remote feature ID, scoped to ImporterMain.siteno; the
    ''' mapper below does the same for valueno.
    ''' </summary>
    Public MappingFeature As New melredor.App.Core_Prestashop_LinkMapper(Of Stock.Stock_Feature)("Stock_Feature", "product_features", ImporterMain.siteno)
    Public MappingFeatureValue As New melredor.App.Core_Prestashop_LinkMapper(Of Stock.Stock_Feature_Value)("Stock_Feature_Value", "product_feature_values", ImporterMain.siteno)

    Public Sub New(ByVal main As Prestashop)
        MyBase.New(main)
        Title = "Features"
    End Sub

    Public Overrides Sub Setup(ddx As melredor.MelreDorContext)
        MappingFeature.retrieve(ddx)
        MappingFeatureValue.retrieve(ddx)
    End Sub

    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        Const ns As String = ""
        Dim rootAtt As XName = XNamespace.Get(ns).GetName("a")
        Dim prestaElmn As XName = XNamespace.Get(ns).GetName("prestashop")
        Dim xlinkAttrib As XName = XNamespace.Get("http://www.w3.org/2000/xmlns/").GetName("xlink")
        Dim productFeatureElmn As XName = XNamespace.Get(ns).GetName("product_feature")
        Dim defaultPositionElmn As XName = XNamespace.Get(ns).GetName("position")
        Dim defaultNameElmn As XName = XNamespace.Get(ns).GetName("name")
        Dim defaultNameLanguageElmn As XName = XNamespace.Get(ns).GetName("language")
        Dim defaultNameLanguageIDAttrib As XName = XNamespace.Get(ns).GetName("id")
        Dim defaultQuery As XName = XNamespace.Get(ns).GetName("q")

        Dim defaultFeatureValueElmn As XName = XNamespace.Get(ns).GetName("product_feature_value")
        Dim defaultIDFeatureElmn As XName = XNamespace.Get(ns).GetName("id_feature")
        Dim defaultCustomElmn As XName = XNamespace.Get(ns).GetName("custom")
        Dim defaultNameValueElmn As XName = XNamespace.Get(ns).GetName("value")

        ' Mappings are reloaded here, so Run starts from freshly retrieved state whether or not
        ' Setup ran first.
        MappingFeature.retrieve(ddx)
        MappingFeatureValue.retrieve(ddx)

        Dim cc = New MelreDorQuery(Of Stock.Stock_Feature)(ddx)
        ' The XElement only carries the multi-line SQL text. Its Value limits the query to
        ' features linked to at least one stock item that matches the appended
        ' ImporterMain.SQLItemsWhere condition.
        cc.AddCustomWhere(New XElement(rootAtt, "STOCKFEATURENO in (" & vbLf &
"select distinct Stock_Feature.STOCKFEATURENO from Stock_Feature" & vbLf &
"left join STOCK_FEATURE_LINK on (STOCK_FEATURE_LINK.STOCKFEATURENO = Stock_Feature.STOCKFEATURENO)" & vbLf &
"left join STMASTER on (STOCK_FEATURE_LINK.STOCKNO = STMASTER.STOCKNO) " & vbLf &
"where " & vbLf).Value & ImporterMain.SQLItemsWhere & " )")
        cc.Run()
        Dim retval = cc.List

        Dim cont As Integer = retval.Count
        Dim n As Integer = 1
        Dim maxlen = 255
        ' Value names are cut by string2name to 255 characters, or to 512 when the config flag is
        ' true (its default); feature names are cut to 127.
        If ddx.Config.getConfigBool("integrate.prestashop.extended_feature_value", True) Then maxlen = 512

        RemoveNotExistOnWeb(MappingFeature, ddx, "product_feature", "product_features")
        RemoveNotExistOnWeb(MappingFeatureValue, ddx, "product_feature_value", "product_feature_values")

        For Each itm In retval
            Me.RaiseItemProgress(cont, n, "Processing...") : n += 1
            ' A feature with no order gets its list position plus one and is saved, e.g. the third
            ' feature with orderer 0 gets 3.
            If itm.orderer = 0 Then itm.orderer = retval.IndexOf(itm) + 1 : ddx.Save(itm)
            Dim featureXML = New XDocument(New XDeclaration("1.0", "UTF-8", Nothing))
            featureXML.Add(New XElement(prestaElmn, New XAttribute(xlinkAttrib, "http://www.w3.org/1999/xlink"),
                                        New XElement(productFeatureElmn, New XElement(defaultPositionElmn, itm.orderer), New XElement(defaultNameElmn, New XElement(defaultNameLanguageElmn, New XAttribute(defaultNameLanguageIDAttrib, "1"), string2name(itm.name, 127))))))
            itm.Values.Load(Nothing, False)
            Dim pfx As String = Nothing
            ' With no remote feature mapped, any mappings of its values are dropped, so the values
            ' are sent with no remote ID under the feature's newly created one.
            If MappingFeature.ContainsKey(itm.stockfeatureno) Then
                pfx = MappingFeature.item(itm.stockfeatureno)
            Else
                For Each vv In itm.Values
                    If MappingFeatureValue.ContainsKey(vv.valueno) Then
                        MappingFeatureValue.Delete(ddx, vv.valueno)
                    End If
                Next
            End If
            ' pfx is Nothing here when the feature has no mapping yet.
            AddUpdateXML(MappingFeature, ddx, pfx, itm.stockfeatureno, featureXML, "product_feature", "product_features", False)
            If MappingFeature.ContainsKey(itm.stockfeatureno) Then
                pfx = MappingFeature.item(itm.stockfeatureno)
            Else
                ' Exit Sub ends the whole run, not just this feature, so later features are not
                ' processed.
                Exit Sub
            End If

            ' Collects the value numbers of this feature that are linked to web stock items
            ' (IS_WEB = 1). Values outside this list are skipped below.
            Dim xval = ddx.getSQLScalarValuesInteger(New XElement(defaultQuery, "select distinct STOCK_FEATURE_LINK.valueno from STOCK_FEATURE_LINK" & vbLf &
"left join STMASTER on (STOCK_FEATURE_LINK.STOCKNO = STMASTER.STOCKNO) " & vbLf &
"where STMASTER.IS_WEB = 1 AND STOCKFEATURENO = @featno").Value, New With {.featno = itm.stockfeatureno})
            Dim cnt2 As Integer = xval.Count
            Dim cnv2 As Integer = 0

            ' BeginSave and EndSave bracket the value loop. The ender label lets a cancelled run
            ' still reach EndSave before the outer loop exits.
            ddx.BeginSave(False, False, Nothing, Nothing)
            For Each iv In itm.Values
                If String.IsNullOrEmpty(iv.feature_value) Then Continue For
                If xval.Contains(iv.valueno) = False Then Continue For
                cnv2 += 1
                ' n is not advanced here, so the overall count stays on the current feature while
                ' the text shows the value's place, e.g. "(2 of 5)".
                Me.RaiseItemProgress(cont, n, String.Format("({2} of {3}) {0}:{1}", itm.name, Left(iv.feature_value, 30), cnv2, cnt2))
                ' Values with no order get the count of values accepted so far, e.g. the third
                ' value sent gets 3.
                If iv.orderer = 0 Then iv.orderer = cnv2 : ddx.Save(iv)
                featureXML = New XDocument(New XDeclaration("1.0", "UTF-8", Nothing))
                featureXML.Add(New XElement(prestaElmn, New XAttribute(xlinkAttrib, "http://www.w3.org/1999/xlink"),
                                        New XElement(defaultFeatureValueElmn, New XElement(defaultIDFeatureElmn, pfx),
                                                        New XElement(defaultCustomElmn, ""),
                                                        New XElement(defaultNameValueElmn, New XElement(defaultNameLanguageElmn, New XAttribute(defaultNameLanguageIDAttrib, "1"), string2name(iv.feature_value, maxlen))),
                                                        New XElement(defaultPositionElmn, iv.orderer))))
                Dim psID As String = Nothing
                If MappingFeatureValue.ContainsKey(iv.valueno) Then
                    psID = MappingFeatureValue.item(iv.valueno)
                End If
                AddUpdateXML(MappingFeatureValue, ddx, psID, iv.valueno, featureXML, "product_feature_value", "product_feature_values", False)
                If ImporterMain.cts.IsCancellationRequested Then GoTo ender
            Next
ender:      ddx.EndSave(False)
            If ImporterMain.cts.IsCancellationRequested Then Exit For

        Next

    End Sub


    ''' <summary>
    ''' Passes both mappers with their resource names to DeleteNotExportedOnPrestashop, features
    ''' first and then values.
    ''' </summary>
    Public Overrides Sub Cleanup(ddx As melredor.MelreDorContext)
        DeleteNotExportedOnPrestashop(MappingFeature, ddx, "product_feature", "product_features")
        DeleteNotExportedOnPrestashop(MappingFeatureValue, ddx, "product_feature_value", "product_feature_values")
    End Sub
End Class
End Namespace
