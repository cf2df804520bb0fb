' Models the variant combinations of a master stock item. Each combination links the master to a
' linked stock item (optionally a unit) and carries its own attribute values and images as child
' lists, which are saved after the combination itself. Combination attributes are kept in line
' with the master's attributes: missing ones are added, ones the master lacks are removed, and
' duplicates by attribute number are dropped after loading. Shared helpers report which masters a
' variant belongs to and pick a master's default combination, which is the one with the lowest
' inclusive customer price.
Namespace Stock
Public Class Stock_Combination
    Inherits DD.Stock.Stock_Combination
    Implements IDetailObject(Of Stmaster)

    ''' <summary>
    ''' Both child lists are created with this combination as their master, so their rows are tied
    ''' to it through stockcombinationno.
    ''' </summary>
    Public WithEvents Attributes As New propStock_Combination_Attribute(Me)
    Public WithEvents Images As New propStock_Combination_Image(Me)

    Public Sub setParent(ob As Stmaster) Implements IDetailObject(Of Stmaster).setParent
        Call setMasterstock(ob)
    End Sub
    Public Sub Init()
        Attributes.NewMaster()
        Images.NewMaster()
    End Sub
    ''' <summary>
    ''' Stores the context that Maintenance, RemoveAttributesMissingOnMaster and the AfterSave
    ''' handler later pass to delete and save calls.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Init()
    End Sub
    Private Sub Attributes_AfterLoad() Handles Attributes.AfterLoad
        Maintenance()
    End Sub
    ''' <summary>
    ''' Iterates over a copy so that deleting rows does not disturb the loop. The first row for each
    ''' attribute number is kept and later ones are deleted; rows with no attribute number are
    ''' skipped. Example: numbers 4, 9, 4 lose the third row.
    ''' </summary>
    Public Sub Maintenance()
        Dim currentatrs As New List(Of Integer)
        For Each a As Stock_Combination_Attribute In Attributes.Copy
            If a.stock_attribute_no Is Nothing Then
                Continue For
            End If
            If currentatrs.Contains(a.stock_attribute_no) Then
                Call Attributes.DeleteItem(_ddx, a)
            Else
                currentatrs.Add(a.stock_attribute_no)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Stops early if there is no master, the master has no attribute list, or Attributes is not
    ''' loaded. Each master attribute that has no matching row is added with Nothing as its value.
    ''' </summary>
    Public Sub AddMasterAttributes()
        If masterstockno Is Nothing Then Exit Sub
        Call loadMasterstock(False, False)
        If Masterstock.Attributes Is Nothing Then Exit Sub
        If Attributes.IsLoaded = False Then Return
        For Each msa As Stock_Attribute In Masterstock.Attributes
            Dim found As Boolean = False
            For Each pca As Stock_Combination_Attribute In Attributes
                If msa.stock_attribute_no = pca.stock_attribute_no Then
                    found = True
                End If
            Next
            If found = False Then
                Call Attributes.Add(msa, Nothing)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors AddMasterAttributes. Rows whose attribute number is not among the master's
    ''' attributes are deleted, and the loop runs over a copy so the deletions are safe to make
    ''' mid-loop.
    ''' </summary>
    Public Sub RemoveAttributesMissingOnMaster()
        If masterstockno Is Nothing Then Exit Sub
        Call loadMasterstock(False, False)
        If Masterstock.Attributes Is Nothing Then Exit Sub
        If Attributes.IsLoaded = False Then Return
        For Each pca As Stock_Combination_Attribute In Attributes.Copy
            Dim found As Boolean = False
            For Each msa As Stock_Attribute In Masterstock.Attributes
                If pca.stock_attribute_no = msa.stock_attribute_no Then
                    found = True
                End If
            Next
            If found = False Then
                Call Attributes.DeleteItem(_ddx, pca)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only child lists that were loaded are saved, so lists that were never touched are not
    ''' written.
    ''' </summary>
    Private Sub Stock_Combination_AfterSave() Handles Me.AfterSave
        If Attributes.IsLoaded Then
            Call Attributes.Save(_ddx)
        End If
        If Images.IsLoaded Then
            Call Images.Save(_ddx)
        End If
    End Sub
    ''' <summary>
    ''' The combination's image is the first row in Images. The getter returns Nothing when the list
    ''' is not loaded or is empty.
    ''' </summary>
    Public Property StockImageNo As Integer?
        Get
            If Images.IsLoaded = False Then Return Nothing
            If Images.Count = 0 Then Return Nothing
            Return Images(0).stockimageno
        End Get
        Set(value As Integer?)
            ' Loads the images before the setter compares values. Assigning the current number
            ' returns before PropertyHasChanged. Any other number deletes all existing image rows
            ' and adds exactly one new row, and Nothing simply deletes all rows.
            Call Images.Load(Nothing)
            If value Is Nothing Then
                Call Images.DeleteAll(_ddx)
            Else
                If value.HasValue AndAlso value = StockImageNo Then Exit Property
                Dim td As Stock_Combination_Image = Nothing
                td = New Stock_Combination_Image()
                td.stockimageno = value
                Call td.setStockcombination(Me)
                Call Images.DeleteAll(_ddx)
                Call Images.Add(td)
            End If
            Call PropertyHasChanged("StockImageNo")
        End Set
    End Property

    Public Class IsLinkedToMoreThanOneMainResult
        Public Property IsLinkedToMoreThanOneMain As Boolean
        Public Property MainCodes As List(Of String) = New List(Of String)
    End Class
    ''' <summary>
    ''' Finds every combination whose linked stock is the given variant. More than one row means the
    ''' variant belongs to several masters, and the master codes are then collected, skipping rows
    ''' without a master. With one row or none, MainCodes stays empty.
    ''' </summary>
    Public Shared Function IsLinkedToMoreThanOneMain(ddx As MelreDorContext, variant_stockno As Integer) As IsLinkedToMoreThanOneMainResult
        Dim q As New MelreDorQuery(Of Stock_Combination)(ddx)
        Call q.AddWhere("LINKEDSTOCKNO", variant_stockno)
        Call q.Run()
        Dim rslt As New IsLinkedToMoreThanOneMainResult()
        If q.List.Count <= 1 Then
            rslt.IsLinkedToMoreThanOneMain = False
        Else
            rslt.IsLinkedToMoreThanOneMain = True
            For Each mc In q.List
                If mc.masterstockno Is Nothing Then Continue For
                Call rslt.MainCodes.Add(mc.Masterstock.stcode)
            Next
        End If
        Return rslt
    End Function

    ''' <summary>
    ''' A single combination is returned without any pricing. Otherwise each combination is priced
    ''' for one unit, including VAT, and the strict &lt; keeps the earlier combination on a tie.
    ''' Example: prices 12.50 and 9.99 select the second. If none can be priced, the first
    ''' combination is returned.
    ''' </summary>
    Public Shared Function GetDefaultCombo(ddx As MelreDorContext, stockno As Integer) As Stock_Combination
        Dim raw As MelreDorBindingList(Of Stock_Combination) = ddx.AllWhereProp(Of Stock_Combination)("masterstockno", stockno)
        If raw.Count = 0 Then Return Nothing
        Dim cheapest As Decimal = Decimal.MaxValue
        Dim cheapestcombo As Stock_Combination = raw.Item(0)
        If raw.Count = 1 Then Return cheapestcombo
        For Each c In raw
            Dim stockprice As Stock_Unit_Price
            If c.linkedunitno IsNot Nothing Then
                ' A linked unit's price row is loaded directly by using linkedunitno as its key.
                ' Without a linked unit, the linked stock's main price is used, and the
                ' combination is skipped if no main price exists.
                stockprice = ddx.Load(Of Stock_Unit_Price)(c.linkedunitno)
            Else
                stockprice = Stock_Unit_Price.GetItemMainPrice(ddx, c.linkedstockno)
                If stockprice Is Nothing Then Continue For
            End If
            Dim total As Decimal = stockprice.PriceForCustomer_inc(Nothing, Nothing, 1D)
            If total < cheapest Then
                cheapestcombo = c
                cheapest = total
            End If
        Next
        Return cheapestcombo
    End Function
End Class

Public Class propStock_Combination
    Inherits MelreDorDetailBindingList(Of Stmaster, Stock_Combination)

    Public Sub New(stm As Stmaster)
        MyBase.New("masterstockno", stm)
    End Sub
    ''' <summary>
    ''' Looks for combinations where this master is itself the linked stock, and returns the first
    ''' one found.
    ''' </summary>
    Public Function MasterCombo(ddx As MelreDorContext) As Stock_Combination
        Dim q As New MelreDorQuery(Of Stock_Combination)(ddx)
        Call q.AddWhere("linkedstockno", _master.stockno)
        Call q.Run()
        If q.List.Count > 0 Then
            Return q.List(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' A combination matches only if it has the named attribute, that attribute has a value row,
    ''' and the value's atr_value equals the given text.
    ''' </summary>
    Public Function FindAllByAtrValue(atrname As String, atrvalue As String) As List(Of Stock_Combination)
        Dim rslt As New List(Of Stock_Combination)
        For Each ch As Stock_Combination In Me
            Dim xa As Stock_Combination_Attribute = ch.Attributes.GetByName(atrname)
            If xa IsNot Nothing AndAlso xa.Stock_Attribute_Value_ IsNot Nothing AndAlso xa.Stock_Attribute_Value_.atr_value = atrvalue Then
                rslt.Add(ch)
            End If
        Next
        Return rslt
    End Function
    ''' <summary>
    ''' With findexisting_stockno set, a combination already linked to the same stock number is
    ''' returned instead of adding a duplicate.
    ''' </summary>
    Public Overloads Function Add(ByVal linked As Integer, ByVal findexisting_stockno As Boolean) As Stock_Combination
        If findexisting_stockno Then
            For Each c As Stock_Combination In Me
                If c.linkedstockno = linked Then
                    Return c
                End If
            Next
        End If
        Dim pc As New Stock_Combination()
        pc.Init()
        pc.linkedstockno = linked
        Call pc.setMasterstock(_master)
        Call Add(pc)

        Return pc
    End Function
    ''' <summary>
    ''' Always reuses an existing combination for the same linked stock number before creating a new
    ''' one.
    ''' </summary>
    Public Overloads Function Add(ByVal linked As Stmaster) As Stock_Combination
        For Each c As Stock_Combination In Me
            If linked.stockno = c.linkedstockno Then
                Return c
            End If
        Next
        Dim pc As New Stock_Combination()
        pc.Init()
        pc.setLinkedstock(linked)
        Call Add(pc)
        Return pc
    End Function
    Public Sub AddMissingMasterAttributes()
        If IsLoaded = False Then Return
        For Each c As Stock_Combination In Me
            Call c.AddMasterAttributes()
        Next
    End Sub
    Public Sub RemoveAttributesMissingOnMaster()
        If IsLoaded = False Then Return
        For Each c As Stock_Combination In Me
            Call c.RemoveAttributesMissingOnMaster()
        Next
    End Sub
End Class

Public Class Stock_Combination_Attribute
    Inherits DD.Stock.Stock_Combination_Attribute
    Implements IDetailObject(Of Stock_Combination)

    Public Sub setParent(ob As Stock_Combination) Implements IDetailObject(Of Stock_Combination).setParent
        Call setStockcombination(ob)
    End Sub

End Class

Public Class propStock_Combination_Attribute
    Inherits MelreDorDetailBindingList(Of Stock_Combination, Stock_Combination_Attribute)

    Public Sub New(ByVal stm As Stock_Combination)
        MyBase.New("stockcombinationno", stm)
    End Sub
    ''' <summary>
    ''' Works as an upsert keyed on attribute number. If several rows match, the last one wins. The
    ''' value is then set on either the existing row or the new one.
    ''' </summary>
    Public Overloads Sub Add(attribute As Stock_Attribute, atrvalue As Stock_Attribute_Value)
        Dim c As Stock_Combination_Attribute = Nothing
        For Each ch As Stock_Combination_Attribute In Me
            If ch.stock_attribute_no = attribute.stock_attribute_no Then
                c = ch
            End If
        Next
        If c Is Nothing Then
            c = New Stock_Combination_Attribute()
            Call c.setStock_Attribute_(attribute)
            Call Add(c)
        End If
        Call c.setStock_Attribute_Value_(atrvalue)
    End Sub
    ''' <summary>
    ''' Same upsert as the object-based overload, but it sets the attribute number and value number
    ''' directly.
    ''' </summary>
    Public Overloads Sub Add(ByVal attributeno As Integer, ByVal atrvalueno As Integer)
        Dim c As Stock_Combination_Attribute = Nothing
        For Each ch As Stock_Combination_Attribute In Me
            If ch.stock_attribute_no = attributeno Then
                c = ch
            End If
        Next
        If c Is Nothing Then
            c = New Stock_Combination_Attribute()
            c.stock_attribute_no = attributeno
            Call Add(c)
        End If
        c.stock_attribute_value_no = atrvalueno
    End Sub
    ''' <summary>
    ''' Returns the first row whose attribute name matches; Nothing if there is none.
    ''' </summary>
    Public Function GetByName(atrname As String) As Stock_Combination_Attribute
        For Each ch As Stock_Combination_Attribute In Me
            If ch.Stock_Attribute_.name = atrname Then
                Return ch
            End If
        Next
        Return Nothing
    End Function
End Class

Public Class Stock_Combination_Image
    Inherits DD.Stock.Stock_Combination_Image
    Implements IDetailObject(Of Stock_Combination)

    Public Sub setParent(ob As Stock_Combination) Implements IDetailObject(Of Stock_Combination).setParent
        Call setStockcombination(ob)
    End Sub
End Class

Public Class propStock_Combination_Image
    Inherits MelreDorDetailBindingList(Of Stock_Combination, Stock_Combination_Image)

    Public Sub New(ByVal stm As Stock_Combination)
        MyBase.New("stockcombinationno", stm)
    End Sub
    Public Overloads Sub Add(ByVal stimg As Stock_Image)
        Dim val As New Stock_Combination_Image()
        Call val.setStockimage(stimg)
        Call Add(val)
    End Sub
End Class
End Namespace
