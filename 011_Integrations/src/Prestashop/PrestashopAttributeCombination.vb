' Pushes the stock combinations of web-exported virtual master items to Prestashop as combination
' resources, and keeps Mapping, the link from stockcombinationno to a Prestashop id, in step. Run
' reloads and prunes Mapping, then works out each master's default combination with
' DetermineDefaultCombinations. It then sends every non-default combination, followed by the
' defaults, through AddUpdateCombo on parallel task lists. AddUpdateCombo reads the Mappings of
' the attribute value, product export and product image items as they stand, so the parent
' product, option value and image ids it needs must already be held there.
Imports System.Threading
Imports AppCore.Utils
Imports melredor
Imports melredor.App
Imports melredor.App.Core.Utils
Imports melredor.Stock
Imports System.Xml.Linq
Imports FirebirdSql.Data.FirebirdClient
Imports melredor.Utils

Namespace Prestashop
Public Class PrestashopAttributeCombination
  Inherits WSItemBase

  ''' <summary>
  ''' Keyed by stockcombinationno with the Prestashop combination id as value; Setup and Run reload
  ''' it from the database before it is used.
  ''' </summary>
  Public Mapping As New Core_Prestashop_LinkMapper(Of Stock_Combination)("Stock_Combination", "combination", ImporterMain.siteno)
  Public Sub New(main As Prestashop)
    MyBase.New(main)
    Title = "Combination"
  End Sub


  Public Overrides Sub Setup(ddx As melredor.MelreDorContext)
    Mapping.retrieve(ddx)
  End Sub

  ''' <summary>
  ''' Builds the combination XML for one stockcombinationno and hands it to AddUpdateXML.
  ''' defaultstockcombinationno is the default combination of the same master; when it is Nothing or
  ''' equals stockcombinationno the price impact is 0, and only in the equal case is default_on 1.
  ''' </summary>
  Private Sub AddUpdateCombo(ddx As MelreDorContext, stockcombinationno As Integer, defaultstockcombinationno As Integer?)
    Dim x As XNamespace = XNamespace.Get("")
    Dim prestashop As XName = x.GetName("prestashop")
    ' A name in the xmlns namespace makes the XAttribute below a namespace declaration, so the
    ' root carries xmlns:xlink while every element stays in the empty namespace.
    Dim xlink As XName = XNamespace.Get("http://www.w3.org/2000/xmlns/").GetName("xlink")
    Dim combination As XName = x.GetName("combination")
    Dim id_product As XName = x.GetName("id_product")
    Dim reference As XName = x.GetName("reference")
    Dim supplier_reference As XName = x.GetName("supplier_reference")
    Dim price As XName = x.GetName("price")
    Dim unit_price_impact As XName = x.GetName("unit_price_impact")
    Dim weight As XName = x.GetName("weight")
    Dim default_on As XName = x.GetName("default_on")
    Dim minimal_quantity As XName = x.GetName("minimal_quantity")
    Dim low_stock_alert As XName = x.GetName("low_stock_alert")
    Dim quantity As XName = x.GetName("quantity")
    Dim associations As XName = x.GetName("associations")
    Dim product_option_values As XName = x.GetName("product_option_values")
    Dim units As String = "combinations"
    Dim unit As String = "combination"

    ' Option value, parent product and image ids come from these Mappings; local items with no
    ' entry there are simply left out of the XML.
    Dim fpm = ImporterMain.Resolve(Of PrestashopAttributeValue)().Mapping
    Dim pem = ImporterMain.Resolve(Of PrestashopProductExport)().Mapping
    Dim ppim = ImporterMain.Resolve(Of PrestashopProductImage)().Mapping

    Dim build = ddx.Load(Of Stock_Combination)(stockcombinationno)
    build.Attributes.Load(Nothing, False)
    build.Maintenance()
    build.loadLinkedstock(False, False)
    build.loadMasterstock(False, False)
    Dim linkedstock = build.Linkedstock
    linkedstock.loadMain_Unit(False, False)

    ' The price unit is the combination's own linked unit when set, otherwise the main unit of the
    ' linked stock item; the default combination's unit is picked the same way further down.
    Dim cu As Stock_Unit_Price
    If build.linkedunitno.HasValue Then
      build.loadLinkedunit(False, False)
      cu = build.Linkedunit
    Else
      cu = build.Linkedstock.Main_Unit
    End If

    Dim pno = build.stockcombinationno
    Dim sku = build.Linkedstock.stcode

    'get webshop id product
    If (Not pem.ContainsKey(build.masterstockno)) Then
      ' Without an exported parent product the link for this combination is dropped and nothing is
      ' sent.
      Mapping.Delete(ddx, build.stockcombinationno)
      Return
    End If

    ' Stays equal to cu when no default is given, which makes the impact below exactly 0.
    Dim default_pu = cu

    Dim isdef As Boolean = False
    If defaultstockcombinationno.HasValue Then
      isdef = (defaultstockcombinationno = stockcombinationno)
      If isdef Then
        default_pu = cu
      Else
        Dim debuild = ddx.Load(Of Stock_Combination)(defaultstockcombinationno)
        If debuild.linkedunitno.HasValue Then
          debuild.loadLinkedunit(False, False)
          default_pu = debuild.Linkedunit
        Else
          debuild.loadLinkedstock(False, False)
          debuild.Linkedstock.loadMain_Unit(False, False)
          default_pu = debuild.Linkedstock.Main_Unit
        End If
      End If
    End If

    ' price should be price for unit/unit = inc price/exc price 
    Dim pu_ex = default_pu.ExFromInc(default_pu.GetPriceInclByLevel(ImporterMain.PriceLevel), 6)

    ' Both prices are excl. prices derived from the incl. price at ImporterMain.PriceLevel, and
    ' the difference is sent as the combination price. For example, 12.50 for this unit and 10.00
    ' for the default unit gives 2.50, and a cheaper unit gives a negative value.
    Dim curr = cu.ExFromInc(cu.GetPriceInclByLevel(ImporterMain.PriceLevel), 6)
    Dim impact = curr - pu_ex

    ' quantity is the available stock rounded down and never below 0: 3.7 gives 3 and -2 gives 0.
    ' product_option_values is created empty so it exists even for a combination with no mapped
    ' attributes.
    Dim xml = New XDocument(New XDeclaration("1.0", "UTF-8", Nothing),
                            New XElement(prestashop, New XAttribute(xlink, "http://www.w3.org/1999/xlink"),
                                         New XElement(combination,
                                                      New XElement(id_product, pem(build.masterstockno)),
                                                      New XElement(reference, string2name(linkedstock.stcode, 127)),
                                                      New XElement(supplier_reference, stringlimit(linkedstock.supplierstno, 32)),
                                                      New XElement(price, impact),
                                                      New XElement(unit_price_impact, "0"),
                                                      New XElement(weight, linkedstock.mass_kg),
                                                      New XElement(default_on, Bool2Int(isdef)),
                                                      New XElement(quantity, Math.Max(Math.Floor(linkedstock.stock_available), 0)),
                                                      New XElement(minimal_quantity, "1"),
                                                      New XElement(low_stock_alert, "0"),
                                                      New XElement(associations, New XElement(product_option_values, "")))))

    Dim doc = xml
    ' Attribute values without a number or without a Prestashop option value id are skipped, so
    ' fewer option values than exist locally may be sent.
    build.Attributes.Load(Nothing, False)
    For Each att As Stock_Combination_Attribute In build.Attributes
      If Not att.stock_attribute_value_no Is Nothing AndAlso fpm.ContainsKey(att.stock_attribute_value_no) Then
        Dim colv As Integer = fpm(att.stock_attribute_value_no)
        Dim newel As XElement = <product_option_value>
                                  <id><%= colv %></id>
                                </product_option_value>

        doc.Root.Element("combination").Element("associations").Element("product_option_values").Add(newel)
      End If
    Next

    linkedstock.Images.Load(Nothing, False)
    build.Images.Load(Nothing, False)

    'for images, in presta 1.4 all the images need te be assigned to the default combo
    Dim hi = New HashSet(Of Integer)
    For Each img In linkedstock.Images
      hi.Add(img.stockimageno)
    Next
    For Each img In build.Images
      hi.Add(img.stockimageno)
    Next
    ' The images element is added whenever local images exist, even if none of them is mapped, in
    ' which case it stays empty.
    If hi.Count > 0 Then
      Dim newel As XElement = <images></images>
      doc.Root.Element("combination").Element("associations").Add(newel)
      For Each imageid In hi
        If ppim.ContainsKey(imageid) Then
          Dim colv As Integer = ppim(imageid)
          Dim newel2 As XElement = <image>
                                     <id><%= colv %></id>
                                   </image>

          doc.Root.Element("combination").Element("associations").Element("images").Add(newel2)
        End If
      Next
    End If

    ' psid stays Nothing when the combination has no link yet; AddUpdateXML receives it together
    ' with pno and Mapping.
    Dim psid As String = Nothing
    If Mapping.ContainsKey(pno) Then
      psid = Mapping(pno)
    End If

    AddUpdateXML(Mapping, ddx, psid, pno, doc, unit, units, False)

  End Sub

  ''' <summary>
  ''' Parallel task that finds the default combination of each master stock number. ProduceItem
  ''' returns Nothing for a master where Stock_Combination.GetDefaultCombo finds none.
  ''' </summary>
  Private Class DetermineDefaultCombinations
    Inherits MultiConsumerTaskWithDBAndResult(Of Integer, Result)

    Class Result
      Public masterstockno As Integer
      Public defaultstockcombinationno As Integer
    End Class

    Public Overrides Function ProduceItem(ddx As MelreDorContext, masterstockno As Integer) As Result

      Dim defcombo = Stock_Combination.GetDefaultCombo(ddx, masterstockno)
      If defcombo Is Nothing Then
        Return Nothing
      End If
      Dim res = New Result
      res.masterstockno = masterstockno
      res.defaultstockcombinationno = defcombo.stockcombinationno
      Return res
    End Function

  End Class

  ''' <summary>
  ''' Order matters here: Mapping is refreshed and pruned before any upload, and defaults are known
  ''' before any combination is sent. The default combinations are started only after all
  ''' non-defaults have finished.
  ''' </summary>
  Public Overrides Sub Run(ddx As MelreDorContext)

    Dim units As String = "combinations"
    Dim unit As String = "combination"

    RaiseItemProgress(0, 0, "Retrieving Prestashop Mapping...")
    Mapping.retrieve(ddx)

    RaiseItemProgress(0, 0, "Retrieving List...")
    Dim masterc = New MelreDorQuery(Of Stock_Combination)(ddx)
    ' Only combinations whose master is a webshop virtual item passing ImporterMain.SQLItemsWhere
    ' are in scope; the same filter selects allproductno below.
    masterc.AddCustomWhere("masterstockno in (select stockno from stmaster where webshop_virtualitem=1 and " & ImporterMain.SQLItemsWhere & ")")


    '1)  we get the list of combinations currently in melredor
    Dim dicIDUsed = ddx.getSQLScalarValuesInteger(masterc.asPKSubSelect(), Nothing)

    '2) Remove from Mapping Prestashop combinations that are no longer in melredor
    RaiseItemProgress(0, 0, "Cleaning...")
    ' Links whose number is not in dicIDUsed are removed first, then RemoveNotExistOnWeb runs with
    ' the combination resource names.
    Mapping.Cleanup(ddx, dicIDUsed)

    RemoveNotExistOnWeb(Mapping, ddx, unit, units)

    '3) create/update for all remaining id
    RaiseItemProgress(0, 0, "Preparing...")
    ' ctrProd feeds progress for both upload phases; the parallel tasks bump it with
    ' Interlocked.Increment since several threads share it.
    Dim ctrProd = 1
    Dim maxprod = dicIDUsed.Count
    Dim prepare As New List(Of Integer)
    Dim wait As New List(Of Integer)


    RaiseItemProgress(0, 0, "Calculate Default Combo A...")
    Dim allproductno = ddx.getSQLScalarValuesInteger("select stockno from stmaster where webshop_virtualitem=1 and " & ImporterMain.SQLItemsWhere, Nothing)
    Dim dryrun = New DetermineDefaultCombinations
    dryrun.cts = ImporterMain.cts
    dryrun.AddRange(allproductno, True)

    AddHandler dryrun.Progress, Sub(taskperc, taskmsg)
                                   RaiseItemProgress(0, 0, "Calculate Default Combo Part A " & taskmsg)
                                 End Sub
    dryrun.Run(ddx)
    ' Throw leaves the loop, so only the first collected exception is rethrown and no combination
    ' is sent.
    If dryrun.Exceptions.Count > 0 Then
      For Each ex In dryrun.Exceptions
        Throw ex
      Next
    End If

    Dim dicdefaultIDUsed As New HashSet(Of Integer)
    Dim impliedDefault As New Dictionary(Of Integer, Integer) 'will contain for every stockcombination no that is not the default its default
    ' Maps masterstockno to its default stockcombinationno; dicdefaultIDUsed holds just the
    ' default numbers for membership tests.
    Dim dicimpliedDefault As New Dictionary(Of Integer, Integer)

    For Each r In dryrun.ResultValues
      dicdefaultIDUsed.Add(r.defaultstockcombinationno)
      dicimpliedDefault(r.masterstockno) = r.defaultstockcombinationno
    Next

    RaiseItemProgress(0, 0, "Calculate Default Combo Part B...")
    ' The transaction opened here covers the lookups in this loop and is rolled back after it, so
    ' nothing from this phase is written, and the cache is cleared before the parallel phases load
    ' data again.
    ddx.BeginSave(False, False, Nothing, Nothing)
    For Each id In dicIDUsed
      RaiseItemProgress(maxprod, ctrProd, "Calculate Default Combo B...")
      ctrProd += 1
      Dim isdefault As Boolean = False
      ' Example: master 7 with default 21 and combinations 22 and 23 puts 21 in prepare and 22 and
      ' 23 in wait, with impliedDefault 22->21 and 23->21.
      If dicdefaultIDUsed.Contains(id) Then
        isdefault = True
      End If

      If isdefault Then
        prepare.Add(id)
      Else
        wait.Add(id)

        Dim globalmasterno = ddx.getSQLvalueInt("select masterstockno from Stock_Combination where stockcombinationno=@stockcombinationno", New With {.stockcombinationno = id})
        ' A combination whose master has no default gets no impliedDefault entry and is later sent
        ' with Nothing, giving impact 0 and default_on 0.
        If (globalmasterno IsNot Nothing) AndAlso dicimpliedDefault.ContainsKey(globalmasterno.Value) Then
          impliedDefault(id) = dicimpliedDefault(globalmasterno.Value)
        End If


      End If
    Next

    RaiseItemProgress(maxprod, ctrProd, "Transaction Ending...")
    ddx.RollbackTransaction()
    ddx.ClearCache()

    ' The counter restarts for the upload phases.
    ctrProd = 1
    ' Each non-default is sent with its master's default number, so its price is an impact
    ' relative to the default's unit.
    Dim nonDefaults = New MPCDBTaskList(Of Integer)(wait, Sub(tddx As melredor.MelreDorContext, stockcombinationno As Integer)
                                                            Dim impliedDefaultMasterNo As Integer? = Nothing
                                                            If impliedDefault.ContainsKey(stockcombinationno) Then
                                                              impliedDefaultMasterNo = impliedDefault(stockcombinationno)
                                                            End If

                                                            AddUpdateCombo(tddx, stockcombinationno, impliedDefaultMasterNo)
                                                            Threading.Interlocked.Increment(ctrProd)
                                                          End Sub)
    AddHandler nonDefaults.Progress, Sub(taskperc, taskmsg)
                                       RaiseItemProgress(maxprod, ctrProd, $"Combos {taskmsg}")
                                     End Sub
    nonDefaults.cts = ImporterMain.cts
    nonDefaults.RunAsyncAndWait(ddx)
    ' Defaults pass their own number, so isdef is true and their impact is 0.
    Dim defaults = New MPCDBTaskList(Of Integer)(prepare, Sub(tddx As melredor.MelreDorContext, stockcombinationno As Integer)
                                                            AddUpdateCombo(tddx, stockcombinationno, stockcombinationno)
                                                            Threading.Interlocked.Increment(ctrProd)
                                                          End Sub)
    AddHandler defaults.Progress, Sub(taskperc, taskmsg)
                                    RaiseItemProgress(maxprod, ctrProd, $"Default Combos {taskmsg}")
                                  End Sub
    defaults.cts = ImporterMain.cts
    defaults.RunAsyncAndWait(ddx)
    ddx.ClearCache()
  End Sub


  Public Overrides Sub Cleanup(ddx As melredor.MelreDorContext)
    Me.DeleteNotExportedOnPrestashop(Mapping, ddx, "combination", "combinations")
  End Sub

End Class
End Namespace
