' Represents a customer's service item, that is, a piece of equipment attached to a Dbmaster
' parent, with its images and configurable property values. Init fills in defaults, and every
' property change re-runs isValid. isValid checks the fields in a fixed order, uses config flags
' to decide which fields are required, and stops at the first failure. After the item is saved,
' the property values are saved too, but only if they were loaded. UpdateStockStats recalculates
' cost and profit figures from stock and job card data for the linked stock item.
Namespace Customer
Public Class Db_Serviceitems
    Inherits DD.Customer.Db_Serviceitems
    Implements IDetailObject(Of Dbmaster)
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport

    ''' <summary>
    ''' Runs after the item's own save. An unloaded property list is skipped, so the stored values
    ''' are neither written nor deleted.
    ''' </summary>
    Private Sub Db_Serviceitems_AfterSave() Handles Me.AfterSave
        If PropertyValues.IsLoaded Then
            PropertyValues.Save(_ddx)
        End If
    End Sub

    ''' <summary>
    ''' Image detail rows, linked to this item through the serviceitemno column.
    ''' </summary>
    Public WithEvents Images As New MelreDorDetailBindingList(Of Db_Serviceitems, Db_Serviceitem_Image)("serviceitemno", Me)
    ''' <summary>
    ''' One value row per defined service-item property; placeholders fill in any property that has
    ''' no stored value.
    ''' </summary>
    Public WithEvents PropertyValues As New propServiceItemProperties(Me)

    ''' <summary>
    ''' Sets the defaults first, then attaches the item to the given customer.
    ''' </summary>
    Public Overloads Sub Init(ddx As MelreDorContext, cust As Dbmaster)
        Init(ddx)
        setCust(cust)
    End Sub

    ''' <summary>
    ''' The default description "New" is deliberately treated as blank by IsEmpty, so a freshly
    ''' initialised row still counts as empty.
    ''' </summary>
    Public Overloads Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Me.aktief = True
        Me.datebought = Date.Today
        Me.description = "New"
        Me.PropertyValues.NewMaster()
    End Sub

    ''' <summary>
    ''' True only when no identifying field has been filled. A description of "New" and a weight of
    ''' 0 count as unfilled, so an item straight after Init returns True.
    ''' </summary>
    Public ReadOnly Property IsEmpty As Boolean
        Get
            If Not String.IsNullOrEmpty(Me.itemcode) Then Return False
            ' And evaluates both sides, but a Nothing description compares to "New" as an empty
            ' string in VB, so no exception is raised.
            If Not String.IsNullOrEmpty(Me.description) And Me.description <> "New" Then Return False
            If Not String.IsNullOrEmpty(Me.regno) Then Return False
            If Not String.IsNullOrEmpty(Me.engineno) Then Return False
            If Not String.IsNullOrEmpty(Me.vinno) Then Return False
            If Not String.IsNullOrEmpty(Me.make) Then Return False
            If Not String.IsNullOrEmpty(Me.model) Then Return False
            If Not String.IsNullOrEmpty(Me.serieno) Then Return False
            If Me.weight <> 0 Then Return False
            If Not String.IsNullOrEmpty(Me.servicemonth) Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' return true if no other item uses this itemcode
    ''' </summary>
    ''' <returns></returns>
    Private Function IsItemCodeUnique() As Boolean
        ' Compares case-insensitively and excludes this item's own row. The anonymous type's
        ' itemcode and serviceitemno members supply the @ parameters, and a count of 0 means the
        ' code is unique.
        Return _ddx.getSQLvalueInt("select count(*) from Db_Serviceitems where upper(itemcode) = upper(@itemcode) AND not serviceitemno = @serviceitemno", New With {itemcode, serviceitemno}) = 0
    End Function

    ''' <summary>
    ''' This flag will be set by isvalid(). Used in bind-list cell renderer to see if row uses missing values
    ''' </summary>
    ''' <remarks></remarks>
    Public Property GridIsValidColumn As Boolean

    ''' <summary>
    ''' implement isvalid for optional configurable rules.
    ''' Also checks for duplicate stock  item.
    ''' </summary>
    ''' <returns></returns>
    Public Overloads Function isValid() As Boolean
        ' Resets the grid flag first, so any early return below leaves the row marked invalid.
        Me.ClearErrors()
        GridIsValidColumn = False
        ' Only the first failing rule sets a column error, because every check returns
        ' immediately.
        If String.IsNullOrEmpty(itemcode) Then
            _error = "Itemcode Required"
            SetColumnError("itemcode", _error)
            Return False
        Else
            If _ddx.Config.getConfigBool("dbserviceitem.itemcode.unique", True) Then
                If Not IsItemCodeUnique() Then
                    SetColumnError("itemcode", "Item Code Not Unique")
                    Return False
                End If
            End If
        End If
        If String.IsNullOrEmpty(description) Then
            _error = "Description Required"
            SetColumnError("description", _error)
            Return False
        End If
        ' Each optional rule is switched on by its own config flag, and its message uses the
        ' configured field label; for example, a label "Reg No" produces "Reg No Required".
        If _ddx.Config.getConfigBool("dbserviceitem.registration.required", True) AndAlso
            String.IsNullOrEmpty(Me.regno) Then
            Me.SetColumnError("regno",
                              String.Format("{0} Required",
                                            _ddx.Config.getConfigStr("dbserviceitem.label.registration", True)))
            Return False
        End If
        If _ddx.Config.getConfigBool("dbserviceitem.engine.required", True) AndAlso
            String.IsNullOrEmpty(Me.engineno) Then
            Me.SetColumnError("engineno",
                              String.Format("{0} Required",
                                            _ddx.Config.getConfigStr("dbserviceitem.label.engine", True)))
            Return False
        End If
        If _ddx.Config.getConfigBool("dbserviceitem.vin.required", True) AndAlso
            String.IsNullOrEmpty(Me.vinno) Then
            Me.SetColumnError("vinno",
                              String.Format("{0} Required",
                                            _ddx.Config.getConfigStr("dbserviceitem.label.vin", True)))
            Return False
        End If
        If _ddx.Config.getConfigBool("dbserviceitem.make.required", True) AndAlso
            String.IsNullOrEmpty(Me.make) Then
            Me.SetColumnError("make",
                              String.Format("{0} Required",
                                            _ddx.Config.getConfigStr("dbserviceitem.label.make", True)))
            Return False
        End If
        If _ddx.Config.getConfigBool("dbserviceitem.model.required", True) AndAlso
            String.IsNullOrEmpty(Me.model) Then
            Me.SetColumnError("model",
                              String.Format("{0} Required",
                                            _ddx.Config.getConfigStr("dbserviceitem.label.model", True)))
            Return False
        End If
        If _ddx.Config.getConfigBool("dbserviceitem.serie.required", True) AndAlso
            String.IsNullOrEmpty(Me.serieno) Then
            Me.SetColumnError("serieno",
                              String.Format("{0} Required",
                                            _ddx.Config.getConfigStr("dbserviceitem.label.serie", True)))
            Return False
        End If
        ' A weight of 0 is treated as missing.
        If _ddx.Config.getConfigBool("dbserviceitem.weight.required", True) AndAlso
            Me.weight = 0 Then
            Me.SetColumnError("weight",
                              String.Format("{0} Required",
                                            _ddx.Config.getConfigStr("dbserviceitem.label.weight", True)))
            Return False
        End If
        If _ddx.Config.getConfigBool("dbserviceitem.service.required", True) AndAlso
            String.IsNullOrEmpty(Me.servicemonth) Then
            Me.SetColumnError("servicemonth",
                              String.Format("{0} Required",
                                            _ddx.Config.getConfigStr("dbserviceitem.label.service", True)))
            Return False
        End If

        'Check for stock#
        If stockno IsNot Nothing Then
            Dim qry As New MelreDorQuery(Of Db_Serviceitems)(_ddx)
            qry.AddWhere(__pkcolname, "<>", __primarykey)
            qry.AddWhere("stockno", stockno)
            qry.Run()
            If qry.List.Count >= 1 Then
                Dim item As Db_Serviceitems = qry.List(0)
                SetColumnError("stockno",
                               String.Format("Stock item already linked to equipment #{0} itemcode:{1}",
                                             item.serviceitemno, item.itemcode))
                Return False
            End If
            ' The linked stock record must be a physical stock item.
            If Not Stock.IsStockPhysical Then
                SetColumnError("stockno", "Only regular stock item supported")
                Return False
            End If
        End If
        ' Can only fail when there is no stock link, since a present stockno was already handled
        ' above.
        If internaljob_increase_stockvalue Then
            If stockno Is Nothing Then
                SetColumnError("stockno", "Required if Internal Job Increase Stock Value")
                Return False
            End If
        End If

        ' Reached only when every rule has passed.
        GridIsValidColumn = True
        Return True
    End Function

    Public Sub setParent(ob As Dbmaster) Implements IDetailObject(Of Dbmaster).setParent
        Me.setCust(ob)
    End Sub

    ''' <summary>
    ''' Returns Nothing when buydate is unset. Otherwise it floors the elapsed days divided by 365,
    ''' so 400 days gives 1.
    ''' </summary>
    Public ReadOnly Property YearsSinceBought As Integer?
        Get
            Dim yrs As Integer
            Dim totaldays As TimeSpan?
            If Me.buydate Is Nothing Then Return Nothing
            totaldays = Date.Today - Me.buydate
            yrs = Math.Floor(totaldays.Value.TotalDays / 365)
            Return yrs
        End Get
    End Property

    ''' <summary>
    ''' Revalidates on every change, so column errors and GridIsValidColumn follow the user's edits;
    ''' each run may query the database.
    ''' </summary>
    Private Sub Db_Serviceitems_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        Me.isValid()
    End Sub

    ''' <summary>
    ''' Passing Nothing counts images with a Nothing or empty tag, because VB string equality treats
    ''' the two alike.
    ''' </summary>
    Public Overloads ReadOnly Property ImageCount As Integer
        Get
            Return ImageCountTag(Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when there is no context. Otherwise it loads the images through getDocImages and
    ''' counts those whose tag equals the given tag.
    ''' </summary>
    Public Overloads Function ImageCountTag(tag As String) As Integer
        If _ddx Is Nothing Then Return 0

        Dim li As New ComponentModel.BindingList(Of melredor.Common.C_Document_Image)
        Dim out As New ComponentModel.BindingList(Of melredor.Common.C_Document_Image)

        li = getDocImages()
        For Each img In li
            If img.tag = tag Then
                out.Add(img)
            End If
        Next
        Return out.Count
    End Function


    'Implement DocImage interface
    Public Overloads Function getDocImages() As MelreDorBindingList(Of melredor.Common.C_Document_Image) Implements IHasDocImage.getDocImages
        ' The detail list is loaded before the helper converts it into document images.
        Me.Images.Load()
        Return DDimageSupport.getDocImagesHelper(Of Db_Serviceitem_Image)(Me.Images)
    End Function

    Public Overloads Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of melredor.Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Db_Serviceitem_Image, Db_Serviceitems)(_ddx, dimgs, Me.Images, Me)
        ' Raises a change for ImageCount so bound views recount the images after a save.
        PropertyHasChanged("ImageCount")
    End Sub

    ''' <summary>
    ''' Wraps a document image in a new detail row linked to this item; the row is not saved here.
    ''' </summary>
    Public Overloads Function NewImage(img As melredor.Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim s As New Db_Serviceitem_Image
        s.setDocimg(img)
        s.setServiceitem(Me)
        Return s
    End Function

    Public Property CellphoneNumber As String
    Public Property EmailAddress As String


    Private _selected As Boolean = False
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            _selected = value
            PropertyHasChanged("Selected")
        End Set
    End Property

    ''' <summary>
    ''' Does nothing when there is no stock link. Uses the ddx argument rather than the item's
    ''' stored context.
    ''' </summary>
    Public Sub UpdateStockStats(ddx As MelreDorContext)
        If stockno Is Nothing Then Exit Sub

        ' Buy price is the sum of costprice over GRV stock detail rows for this stock number, or 0
        ' when there are none.
        Me.buyprice = AppCore.Utils.coalesceDecimal(ddx.getSQLvalueDecimal("select sum(costprice) from STDETAIL where MODULE = 'GRV' and stockno = @stockno", New With {.stockno = Me.stockno.Value}), 0)

        ' Reset to 0 before the turnover rows are added up.
        Me.sell_price = 0
        ' Covers all turnover from Date.MinValue up to today, filtered to this stock number.
        Dim q As New Queries.stock_turnover_qry(ddx, Date.MinValue, Date.Today)
        q.AddWhere("stockno", stockno.Value)
        q.Run()
        For Each sqr In q.List
            Me.sell_price += sqr.turnover
        Next


        ' Workshop cost sums the total_exc of completed, non-cancelled job cards for this service
        ' item, keyed by serviceitemno and not by stockno.
        Me.workshop_cost = AppCore.Utils.coalesceDecimal(ddx.getSQLvalueDecimal("select sum(total_exc) from JOBCARD where JOBCARD.COMPLETED = 1 and cancelled = 0 AND customerserviceitemno = @serviceitemno", New With {serviceitemno}), 0)

        ' For example, buy 10000 plus workshop 1500 gives a total cost of 11500, and a sell price
        ' of 14000 then yields a profit of 2500.
        Me.total_cost = Me.buyprice + Me.workshop_cost
        Me.total_profit = Me.sell_price - Me.total_cost

    End Sub
End Class
End Namespace
