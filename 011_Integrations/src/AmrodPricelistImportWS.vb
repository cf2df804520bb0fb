' Imports a supplier's XML product feed as pricelist items. Run builds the feed URL from
' configuration and the image option, then hands control to the base Run. DoParseFile handles the
' ParseFile event with a file path. It first rewrites that file through an invalid-character
' filter and loads it. It then builds three lookup tables: categories, product-to-category links
' and image lists per simple code. Finally it walks every Product element and enqueues one item
' per distinct item code into ItemsToImport, plus one combo master per simple code that has
' variants.
Imports melreDor
Imports csharpworkarounds
Imports AppCore
Imports System.Xml.Linq
Imports System.IO
Imports System.Text

Public Class AmrodPricelistImportWS
    Inherits PricelistImportWSBase

    ''' <summary>
    ''' The values are distinct powers of two, so they combine with Or into the single FeedOptions
    ''' number sent in the URL; for example 3 Or Images gives 11.
    ''' </summary>
    <Flags()> _
    Private Enum FeedOptions
        [Products] = 1
        [Categories] = 2
        [Branding] = 4
        [Images] = 8
        [Stock] = 16
        [PositionalData] = 32
        [BrandingSpecialData] = 64
    End Enum

    Private _ddx As MelreDorContext

    ''' <summary>
    ''' A ParentID of Nothing marks a root category, and CatPath stops recursing there.
    ''' </summary>
    Private Class AmrodCategory
        Public ID As Guid
        Public ParentID As Guid? = Nothing
        Public Name As String
        Public Parent As AmrodCategory = Nothing
    End Class

    Private Class AmrodProductCategory
        Public ItemID As Guid
        Public CatID As Guid
    End Class

    ''' <summary>
    ''' Only entries whose ImageSizeType is "original" survive parsing. A width of -1 is stored as
    ''' Integer.MaxValue so that it wins every width comparison.
    ''' </summary>
    Private Class AmrodProductImage
        Public ProductBaseCode As String '-->simple
        Public ImageName As String
        Public IsDefaultImage As Boolean
        Public ImageWidth As Integer
        Public ImageHeight As Integer
        Public ImageURL As String
    End Class

    ''' <summary>
    ''' Both configuration numbers must be nonzero, or construction fails before any field is
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal ddx As MelreDorContext)
        If ddx.Config.getConfigInt("integrate.amrod.supplierno") = 0 Then
            Throw New InvalidBizException("Supplier Required")
        End If
        If ddx.Config.getConfigInt("integrate.amrod.stgroupno") = 0 Then
            Throw New InvalidBizException("Group Required")
        End If
        Me.supplierno = ddx.Config.getConfigInt("integrate.amrod.supplierno")
        Me.stgroupno = ddx.Config.getConfigInt("integrate.amrod.stgroupno")
        _ddx = ddx
    End Sub

    Public Overrides Sub Run(baseddx As MelreDorContext)
        ' Products and categories are always requested, and images are added only when
        ' ImportImages is set; with images on, the query carries FeedOptions=11.
        Dim options As Integer = 3 'Prod=1, Category = 2
        If ImportImages Then options = options Or FeedOptions.Images
        Dim acc As String = baseddx.Config.getConfigStr("integrate.amrod.accountno", True)
        ' When no account number is configured, a fixed placeholder goes into the CR parameter
        ' instead of an empty value.
        If String.IsNullOrEmpty(acc) Then acc = "XXX"
        ' The URL is rebuilt on every Run, so a change to ImportImages or the account setting
        ' between runs takes effect.
        PricelistURL = String.Format("https://www.amrod.co.za/feed/v2?FeedOptions={0}&CR={1}", options, acc)
        MyBase.Run(baseddx)
    End Sub

    ''' <summary>
    ''' Recurses up through ParentID and returns the chain from the root down to node. For Bags and
    ''' its child Backpacks, CatPath(Backpacks) calls CatPath(Bags), which returns [Bags], and then
    ''' appends Backpacks. A ParentID absent from Categories throws KeyNotFoundException.
    ''' </summary>
    Private Function CatPath(node As AmrodCategory, Categories As Dictionary(Of Guid, AmrodCategory)) As List(Of AmrodCategory)
        Dim s As List(Of AmrodCategory)
        If Not node.ParentID.HasValue Then
            s = New List(Of AmrodCategory)
            s.Add(node)
            Return s
        End If
        Dim who As AmrodCategory = Categories(node.ParentID)
        Dim pp As List(Of AmrodCategory) = CatPath(who, Categories)
        pp.Add(node)
        Return pp
    End Function

    '########## EXTREMELY EXTREMELY UGLY HACK
    '########## UNTIL AMROD BE SUPPLIED WITH A VALID XML FILE
    Private Sub DoParseFile(fn As String) Handles Me.ParseFile
        ' The cleaned text goes to a sibling .tmp file, which then replaces the original. This way
        ' the source is never truncated while it is still being read. Any I/O failure is rethrown
        ' with a prefixed message, and the original exception is kept as the inner exception.
        Try
            Dim tmpfn As String = String.Format("{0}.tmp", fn)
            Using fw As New FileStream(tmpfn, FileMode.Create, FileAccess.Write, FileShare.Read)
                Using sw As New StreamWriter(fw)
                    For Each line As String In File.ReadLines(fn, Encoding.UTF8)
                        line = csUtil.CleanInvalidXmlChars(line)
                        sw.WriteLine(line)
                    Next
                End Using
            End Using
            File.Delete(fn)
            File.Move(tmpfn, fn)
        Catch ex As Exception
            Throw New Exception(String.Format("Could not filter out Invalid Characters: {0}", ex.Message), ex)
        End Try


        ' The default namespace is taken from the root so that every Element lookup below matches
        ' names qualified by it.
        Dim doc As XElement
        Using sr As New StreamReader(fn, Encoding.UTF8)
            doc = XElement.Load(sr)
        End Using
        Dim XmlNamespace As XNamespace = doc.GetDefaultNamespace()

        ' Categories are read only as direct children of the root, while product-category links
        ' and images are found at any depth. A repeated CategoryId overwrites the earlier entry.
        Dim CatSrc As IEnumerable(Of XElement) = doc.Elements(XmlNamespace + "Category")
        Dim Categories As New Dictionary(Of Guid, AmrodCategory)
        For Each cs As XElement In CatSrc
            Dim c As New AmrodCategory
            c.ID = cs.Element(XmlNamespace + "CategoryId")
            c.Name = cs.Element(XmlNamespace + "Name")
            ' A missing ParentCategoryId converts to Nothing, which makes the category a root.
            c.ParentID = cs.Element(XmlNamespace + "ParentCategoryId")
            Categories(c.ID) = c
        Next

        Dim CatProdSrc As IEnumerable(Of XElement) = doc.Descendants(XmlNamespace + "ProductCategory") 'get All
        ' Each product keeps a single category; a later ProductCategory row for the same ProductId
        ' replaces the earlier one.
        Dim ProductCats As New Dictionary(Of Guid, Guid)
        For Each pc As XElement In CatProdSrc
            Dim p As New AmrodProductCategory
            p.ItemID = pc.Element(XmlNamespace + "ProductId")
            p.CatID = pc.Element(XmlNamespace + "CategoryId")
            ProductCats(p.ItemID) = p.CatID
        Next

        Dim AllImageSrc As IEnumerable(Of XElement) = doc.Descendants(XmlNamespace + "ProductImage") 'get ALL
        Dim images As New Dictionary(Of String, List(Of AmrodProductImage)) 'Base code
        For Each imgx As XElement In AllImageSrc
            Dim i As New AmrodProductImage
            i.ProductBaseCode = imgx.Element(XmlNamespace + "SimpleCode")
            i.ImageName = imgx.Element(XmlNamespace + "ImageName")
            i.IsDefaultImage = imgx.Element(XmlNamespace + "IsDefaultImage")
            i.ImageURL = imgx.Element(XmlNamespace + "ImageUrl")
            i.ImageWidth = imgx.Element(XmlNamespace + "ImageWidth")
            If i.ImageWidth = -1 Then i.ImageWidth = Integer.MaxValue
            ' A missing ImageSizeType element throws here. The size filter runs only after the
            ' other fields are read.
            Dim z As String = imgx.Element(XmlNamespace + "ImageSizeType").Value
            Select Case z
                Case "original"
                Case Else
                    Continue For
            End Select
            ' Among entries with the same name under one simple code, the widest wins. An existing
            ' 800-wide "a.jpg" meets a new 1200-wide one: the 800 entry is removed and the 1200
            ' one added. A new 600-wide entry removes nothing and is dropped.
            If Not images.ContainsKey(i.ProductBaseCode) Then
                images(i.ProductBaseCode) = New List(Of AmrodProductImage)
            End If
            Dim nameDupe As Boolean = False
            Dim removeThese As New List(Of AmrodProductImage)
            For Each kx As AmrodProductImage In images(i.ProductBaseCode)
                If kx.ImageName = i.ImageName Then
                    nameDupe = True
                    If i.ImageWidth > kx.ImageWidth Then removeThese.Add(kx)
                End If
            Next
            For Each kx As AmrodProductImage In removeThese
                images(i.ProductBaseCode).Remove(kx)
            Next
            If Not nameDupe OrElse removeThese.Count > 0 Then images(i.ProductBaseCode).Add(i)
        Next

        'get all products
        Dim ProdSrc As IEnumerable(Of XElement) = From p In doc.Descendants() Where p.Name.LocalName = "Product" Select p
        ' ItemCodeSeen also receives each master's simple code. A later product whose ItemCode
        ' equals an already emitted master code is therefore skipped.
        Dim ComboMasterSeen As New HashSet(Of String)
        Dim ItemCodeSeen As New HashSet(Of String)

        For Each prod As XElement In ProdSrc
            Dim promo As Nullable(Of Integer) = prod.Element(XmlNamespace + "Promotion")
            Dim productId As Guid = prod.Element(XmlNamespace + "ProductId")
            Dim simple As String = prod.Element(XmlNamespace + "SimpleCode")
            ' A product with a Promotion value of 4 is skipped before any item is built.
            If promo.HasValue AndAlso promo.Value = 4 Then Continue For
            Dim px As New PricelistItem With {.ProductCode = prod.Element(XmlNamespace + "ItemCode"), .ProductName = prod.Element(XmlNamespace + "Name")}
            'Check ItemCode - Do Not import if we dont have one
            If px.ProductCode Is Nothing Then Continue For
            If ItemCodeSeen.Contains(px.ProductCode) Then Continue For
            ItemCodeSeen.Add(px.ProductCode)
            px.Memo = prod.Element(XmlNamespace + "Description")
            px.Memo = Utils.nl2br(px.Memo)
            px.ListPrice = prod.Element(XmlNamespace + "Price")
            ' An absent InStock element throws on .Value and aborts the whole parse.
            px.HasStock = prod.Element(XmlNamespace + "InStock").Value
            px.BrandName = prod.Element(XmlNamespace + "Brand")

            ' Category names are appended root-first, so the item's category list is the full path
            ' ending with the product's own category.
            If ProductCats.ContainsKey(productId) Then
                'AMROD just know 1 category good for us
                Dim s As AmrodCategory = Categories(ProductCats(productId))
                Dim pp As List(Of AmrodCategory) = CatPath(s, Categories)
                For Each ds As AmrodCategory In pp
                    px.Category.Add(ds.Name)
                Next
            End If

            ' Every item records its simple code as ComboMasterCode, including an item whose own
            ' code is the simple code.
            px.ComboMasterCode = simple


            Dim sz As String = prod.Element(XmlNamespace + "Size")
            Dim clr As String = prod.Element(XmlNamespace + "Colour")
            ' Size and then colour are appended to the name and also stored as attributes; for
            ' example, Pen with L and Blue becomes "Pen L Blue".
            If Not String.IsNullOrEmpty(sz) Then
                px.Attributes("Size") = sz
                px.ProductName = px.ProductName & " " & sz
            End If
            If Not String.IsNullOrEmpty(clr) Then
                px.Attributes("Colour") = clr
                px.ProductName = px.ProductName & " " & clr
            End If

            ' Images attach only to the item whose code equals its simple code, so variants carry
            ' none and the master created below holds them.
            If px.ProductCode = simple Then
                If images.ContainsKey(simple) Then
                    For Each img As AmrodProductImage In images(simple)
                        px.imageURLs.Add(img.ImageURL)
                    Next
                End If
            End If
            ItemsToImport.Enqueue(px)

            'Now if we have a combomaster and we haven't seen this already, create that master
            If Not String.IsNullOrEmpty(simple) AndAlso px.ProductCode <> simple AndAlso Not ComboMasterSeen.Contains(simple) Then
                Dim mx As New PricelistItem With {.IsComboMaster = True, .ProductCode = simple, .ProductName = prod.Element(XmlNamespace + "Name")}
                mx.Description = px.Description
                mx.Memo = px.Memo
                mx.ListPrice = px.ListPrice
                mx.Category = px.Category
                If images.ContainsKey(simple) Then
                    For Each img As AmrodProductImage In images(simple)
                        mx.imageURLs.Add(img.ImageURL)
                    Next
                End If
                ItemsToImport.Enqueue(mx)
                ComboMasterSeen.Add(simple)
                ItemCodeSeen.Add(simple)
            End If
        Next
    End Sub
End Class
