' Maps rows of a stock-to-image report into typed objects and provides two query classes that each
' load all their rows in one call. Each query's All builds the query on a context, runs it and
' returns its List, so Run must finish before List is read. stock_image_lookup holds the SQL text
' and fills its fields from an IDataReader through a name-to-ordinal map, or from a name-keyed
' dictionary. Both loaders write the private fields directly, so they raise no change notices,
' while the public setters notify only when a value really differs. _ToDictionary emits the same
' thirteen keys the loaders read.
Imports System.Runtime.Serialization
Imports melredor.Components
Imports melredor.Options

Namespace Queries

    ''' <summary>
    ''' Query wrapper for stock_exist_filter rows, adding only read-only setup and a one-call
    ''' loader.
    ''' </summary>
    Public Class stock_exist_filter_qry
        Inherits MelreDorQuery(Of stock_exist_filter)

        Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            ' The flag is set in the constructor, so it is already in place when Run is later
            ' called, whether by All or by a caller.
            _readonly_fast_mode = True
        End Sub

        ''' <summary>
        ''' Shadows hides the base All rather than overriding it, so this version is chosen only
        ''' when called through stock_exist_filter_qry itself. A fresh query is built on every call
        ''' and nothing is cached between calls.
        ''' </summary>
        Public Shared Shadows Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_exist_filter)
            Dim qry As New stock_exist_filter_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class



    Public Class stock_image_lookup_qry
        Inherits MelreDorQuery(Of stock_image_lookup)

        Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            ' Set before any Run, as in the other query classes.
            _readonly_fast_mode = True
        End Sub

        ''' <summary>
        ''' Each call runs the full __SQL_Select_All text of stock_image_lookup, so the list holds
        ''' one entry per stock and image pairing, not one per stock item.
        ''' </summary>
        Public Shared Shadows Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_image_lookup)
            Dim qry As New stock_image_lookup_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class

    ''' <summary>
    ''' One row of the stock image report. Because the SQL left joins from stmaster, a stock item
    ''' with no image still yields one row whose image fields are Nothing, False or 0, and an item
    ''' with three images yields three rows.
    ''' </summary>
    Public Class stock_image_lookup
        Inherits DDBaseGeneric(Of stock_image_lookup)

        ''' <summary>
        ''' A constant returned unchanged on every read and kept out of serialized output by
        ''' IgnoreDataMember.
        ''' </summary>
        <IgnoreDataMember()> Public ReadOnly Property __qhash As String
            Get
                Return "fffc0882980697a03415ab0b10a019c23a691a9a"
            End Get
        End Property

        ''' <summary>
        ''' The row type names no table and no key: the table and primary key both report Nothing.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The setter accepts its value and drops it, so reading the key back after a set still
        ''' gives Nothing.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(ByVal Value As Object)
            End Set
        End Property

        <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property


        Private _stockno As Nullable(Of Integer)
        <DataMember()> Public Overridable Property stockno() As Nullable(Of Integer)
            Get
                Return _stockno
            End Get
            Set(ByVal Value As Nullable(Of Integer))
                ' Change detection: Nothing to Nothing and 5 to 5 do nothing, while Nothing to 5,
                ' 5 to Nothing or 5 to 6 store the value and raise PropertyHasChanged once.
                Dim changed As Boolean = False
                If Not Value.HasValue Then
                    If _stockno.HasValue Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_stockno) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _stockno = Value
                    PropertyHasChanged("stockno")
                End If
            End Set
        End Property

        Private _stcode As String
        <DataMember()> Public Overridable Property stcode() As String
            Get
                Return _stcode
            End Get
            Set(ByVal Value As String)
                ' String.Equals compares ordinally and is case-sensitive, so changing "abc" to
                ' "ABC" counts as a change and notifies, while assigning an equal string does not.
                Dim changed As Boolean = False
                If Value Is Nothing Then
                    If _stcode IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_stcode) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _stcode = Value
                    PropertyHasChanged("stcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read straight from stmaster, so it is filled even on rows with no image.
        ''' </summary>
        Private _description1 As String
        <DataMember()> Public Overridable Property description1() As String
            Get
                Return _description1
            End Get
            Set(ByVal Value As String)
                Dim changed As Boolean = False
                If Value Is Nothing Then
                    If _description1 IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_description1) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _description1 = Value
                    PropertyHasChanged("description1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Taken from stmaster, so it is present on every row, image or not.
        ''' </summary>
        Private _is_web As Boolean
        <DataMember()> Public Overridable Property is_web() As Boolean
            Get
                Return _is_web
            End Get
            Set(ByVal Value As Boolean)
                Dim changed As Boolean = False
                ' A Boolean cannot be Nothing, so a plain inequality test is enough.
                If _is_web <> Value Then
                    changed = True
                End If
                If changed = True Then
                    _is_web = Value
                    PropertyHasChanged("is_web")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Comes from STOCK_IMAGE, so it is Nothing when the stock item has no image link.
        ''' </summary>
        Private _ext_url As String
        <DataMember()> Public Overridable Property ext_url() As String
            Get
                Return _ext_url
            End Get
            Set(ByVal Value As String)
                Dim changed As Boolean = False
                If Value Is Nothing Then
                    If _ext_url IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_ext_url) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _ext_url = Value
                    PropertyHasChanged("ext_url")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Aliased from the document row's name column; it is Nothing when the link has no matching
        ''' document row.
        ''' </summary>
        Private _image_name As String
        <DataMember()> Public Overridable Property image_name() As String
            Get
                Return _image_name
            End Get
            Set(ByVal Value As String)
                Dim changed As Boolean = False
                If Value Is Nothing Then
                    If _image_name IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_image_name) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _image_name = Value
                    PropertyHasChanged("image_name")
                End If
            End Set
        End Property

        Private _image_description As String
        <DataMember()> Public Overridable Property image_description() As String
            Get
                Return _image_description
            End Get
            Set(ByVal Value As String)
                Dim changed As Boolean = False
                If Value Is Nothing Then
                    If _image_description IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_image_description) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _image_description = Value
                    PropertyHasChanged("image_description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read from the document row, so False both when the document says so and when no document
        ''' row joined, because null maps to False.
        ''' </summary>
        Private _is_image As Boolean
        <DataMember()> Public Overridable Property is_image() As Boolean
            Get
                Return _is_image
            End Get
            Set(ByVal Value As Boolean)
                Dim changed As Boolean = False
                If _is_image <> Value Then
                    changed = True
                End If
                If changed = True Then
                    _is_image = Value
                    PropertyHasChanged("is_image")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Filled from the quoted "TYPE" column of the document row, aliased to image_type.
        ''' </summary>
        Private _image_type As String
        <DataMember()> Public Overridable Property image_type() As String
            Get
                Return _image_type
            End Get
            Set(ByVal Value As String)
                Dim changed As Boolean = False
                If Value Is Nothing Then
                    If _image_type IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_image_type) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _image_type = Value
                    PropertyHasChanged("image_type")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Drives the second sort key of the SQL, so the images of one stock item arrive in
        ''' ascending orderer.
        ''' </summary>
        Private _orderer As Nullable(Of Integer)
        <DataMember()> Public Overridable Property orderer() As Nullable(Of Integer)
            Get
                Return _orderer
            End Get
            Set(ByVal Value As Nullable(Of Integer))
                Dim changed As Boolean = False
                If Not Value.HasValue Then
                    If _orderer.HasValue Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_orderer) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _orderer = Value
                    PropertyHasChanged("orderer")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The key that joins STOCK_IMAGE to C_DOCUMENT_IMAGE, read from the document side, so it
        ''' is Nothing when no document row joined.
        ''' </summary>
        Private _docimgno As Nullable(Of Integer)
        <DataMember()> Public Overridable Property docimgno() As Nullable(Of Integer)
            Get
                Return _docimgno
            End Get
            Set(ByVal Value As Nullable(Of Integer))
                Dim changed As Boolean = False
                If Not Value.HasValue Then
                    If _docimgno.HasValue Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_docimgno) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _docimgno = Value
                    PropertyHasChanged("docimgno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Display text from STGROUPS; it is Nothing when the stock item's group has no matching
        ''' STGROUPS row.
        ''' </summary>
        Private _stock_group As String
        <DataMember()> Public Overridable Property stock_group() As String
            Get
                Return _stock_group
            End Get
            Set(ByVal Value As String)
                Dim changed As Boolean = False
                If Value Is Nothing Then
                    If _stock_group IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not Value.Equals(_stock_group) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _stock_group = Value
                    PropertyHasChanged("stock_group")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Size of the document's BITS in kilobytes as computed by the SQL: 3072 bytes gives 3.0.
        ''' It is 0 when the row has no document, because both loaders map the null size to 0.
        ''' </summary>
        Private _doc_size As Decimal
        <DataMember()> Public Overridable Property doc_size() As Decimal
            Get
                Return _doc_size
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                ' Decimal inequality compares numeric value, so setting 3.00 over 3.0 is not a
                ' change.
                If _doc_size <> Value Then
                    changed = True
                End If
                If changed = True Then
                    _doc_size = Value
                    PropertyHasChanged("doc_size")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Name-to-type map of the thirteen serialized columns. The capacity of 13 matches the
        ''' entries, and when a column is added its key must match the loaders and _ToDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim o As New Dictionary(Of String, Type)(13)
            o("stockno") = GetType(Nullable(Of Integer))
            o("stcode") = GetType(String)
            o("description1") = GetType(String)
            o("is_web") = GetType(Boolean)
            o("ext_url") = GetType(String)
            o("image_name") = GetType(String)
            o("image_description") = GetType(String)
            o("is_image") = GetType(Boolean)
            o("image_type") = GetType(String)
            o("orderer") = GetType(Nullable(Of Integer))
            o("docimgno") = GetType(Nullable(Of Integer))
            o("stock_group") = GetType(String)
            o("doc_size") = GetType(Decimal)
            Return o
        End Function

        ''' <summary>
        ''' Fills fields from a name-keyed dictionary and touches only keys that are present, so a
        ''' missing key leaves its field as it was and a partial dictionary updates just those
        ''' fields. DBNull maps to Nothing, False or 0 according to the field's type.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            Dim value As Object = Nothing
            ' Never assigned, so it holds no value and serves as the empty result when a
            ' dictionary entry is Nothing.
            Dim defaultnull_int32 As Nullable(Of Int32)
            If dict.TryGetValue("stockno", value) Then
                If value Is DBNull.Value Then
                    _stockno = Nothing
                Else
                    ' A boxed Integer converts directly. A Nothing entry, as _ToDictionary writes
                    ' for an empty Nullable, comes back as an empty Nullable rather than 0.
                    _stockno = If(value Is Nothing, defaultnull_int32, CType(value, Nullable(Of Int32)))
                End If
            End If
            If dict.TryGetValue("stcode", value) Then
                If value Is DBNull.Value Then
                    _stcode = Nothing
                Else
                    ' CType of a Nothing entry gives Nothing, so a Nothing entry and DBNull both
                    ' clear the string.
                    _stcode = CType(value, String)
                End If
            End If
            If dict.TryGetValue("description1", value) Then
                If value Is DBNull.Value Then
                    _description1 = Nothing
                Else
                    _description1 = CType(value, String)
                End If
            End If
            If dict.TryGetValue("is_web", value) Then
                If value Is DBNull.Value Then
                    ' A database null flag reads as False, so after loading, a false flag cannot
                    ' be told apart from a null one.
                    _is_web = False
                Else
                    _is_web = CType(value, Boolean)
                End If
            End If
            If dict.TryGetValue("ext_url", value) Then
                If value Is DBNull.Value Then
                    _ext_url = Nothing
                Else
                    _ext_url = CType(value, String)
                End If
            End If
            If dict.TryGetValue("image_name", value) Then
                If value Is DBNull.Value Then
                    _image_name = Nothing
                Else
                    _image_name = CType(value, String)
                End If
            End If
            If dict.TryGetValue("image_description", value) Then
                If value Is DBNull.Value Then
                    _image_description = Nothing
                Else
                    _image_description = CType(value, String)
                End If
            End If
            If dict.TryGetValue("is_image", value) Then
                If value Is DBNull.Value Then
                    _is_image = False
                Else
                    _is_image = CType(value, Boolean)
                End If
            End If
            If dict.TryGetValue("image_type", value) Then
                If value Is DBNull.Value Then
                    _image_type = Nothing
                Else
                    _image_type = CType(value, String)
                End If
            End If
            If dict.TryGetValue("orderer", value) Then
                If value Is DBNull.Value Then
                    _orderer = Nothing
                Else
                    _orderer = If(value Is Nothing, defaultnull_int32, CType(value, Nullable(Of Int32)))
                End If
            End If
            If dict.TryGetValue("docimgno", value) Then
                If value Is DBNull.Value Then
                    _docimgno = Nothing
                Else
                    _docimgno = If(value Is Nothing, defaultnull_int32, CType(value, Nullable(Of Int32)))
                End If
            End If
            If dict.TryGetValue("stock_group", value) Then
                If value Is DBNull.Value Then
                    _stock_group = Nothing
                Else
                    _stock_group = CType(value, String)
                End If
            End If
            If dict.TryGetValue("doc_size", value) Then
                If value Is DBNull.Value Then
                    ' A null size, as on a row with no document, becomes 0.
                    _doc_size = 0
                Else
                    _doc_size = CType(value, Decimal)
                End If
            End If
        End Sub


        ''' <summary>
        ''' Emits all thirteen fields under the same keys _FromDictionary reads, so passing its
        ''' output back restores the same values. An empty Nullable boxes to Nothing, not DBNull,
        ''' which is why _FromDictionary also handles Nothing.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim o As New Dictionary(Of String, Object)(13)
            o("stockno") = _stockno
            o("stcode") = _stcode
            o("description1") = _description1
            o("is_web") = _is_web
            o("ext_url") = _ext_url
            o("image_name") = _image_name
            o("image_description") = _image_description
            o("is_image") = _is_image
            o("image_type") = _image_type
            o("orderer") = _orderer
            o("docimgno") = _docimgno
            o("stock_group") = _stock_group
            o("doc_size") = _doc_size
            Return o
        End Function

        ''' <summary>
        ''' Reads the reader's current row. colidx maps column names to ordinals, and a name missing
        ''' from it is skipped, leaving that field unchanged. Each getter is typed, so the column
        ''' must hold the matching type, e.g. an Int32 column for stockno.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If colidx.TryGetValue("stockno", i) Then
                ' The null test must come before the typed getter, because typed getters cannot
                ' return a database null.
                If reader.IsDBNull(i) Then
                    _stockno = Nothing
                Else
                    _stockno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("stcode", i) Then
                If reader.IsDBNull(i) Then
                    _stcode = Nothing
                Else
                    _stcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("description1", i) Then
                If reader.IsDBNull(i) Then
                    _description1 = Nothing
                Else
                    _description1 = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("is_web", i) Then
                If reader.IsDBNull(i) Then
                    _is_web = False
                Else
                    _is_web = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("ext_url", i) Then
                If reader.IsDBNull(i) Then
                    _ext_url = Nothing
                Else
                    _ext_url = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("image_name", i) Then
                If reader.IsDBNull(i) Then
                    _image_name = Nothing
                Else
                    _image_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("image_description", i) Then
                If reader.IsDBNull(i) Then
                    _image_description = Nothing
                Else
                    _image_description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("is_image", i) Then
                If reader.IsDBNull(i) Then
                    _is_image = False
                Else
                    _is_image = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("image_type", i) Then
                If reader.IsDBNull(i) Then
                    _image_type = Nothing
                Else
                    _image_type = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("orderer", i) Then
                If reader.IsDBNull(i) Then
                    _orderer = Nothing
                Else
                    ' orderer is read as Int32 like the other integer keys, so an empty orderer
                    ' stays Nothing rather than 0.
                    _orderer = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("docimgno", i) Then
                If reader.IsDBNull(i) Then
                    _docimgno = Nothing
                Else
                    _docimgno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("stock_group", i) Then
                If reader.IsDBNull(i) Then
                    _stock_group = Nothing
                Else
                    _stock_group = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("doc_size", i) Then
                If reader.IsDBNull(i) Then
                    ' Both loaders agree that a missing size is 0, not Nothing, because doc_size
                    ' is a plain Decimal.
                    _doc_size = 0
                Else
                    ' GetDecimal requires the computed size column to arrive as a decimal-typed
                    ' value.
                    _doc_size = reader.GetDecimal(i)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Full report: every stmaster row, left joined to its stock images, each image's document
        ''' row and its stock group, sorted by stock number and then by image order. The left joins
        ''' keep stock items that have no image or no group, and the size is the byte length of BITS
        ''' divided by 1024.0.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                Dim sql = <sql><![CDATA[select stmaster.stockno,stcode,description1,stmaster.IS_WEB,STOCK_IMAGE.ext_url,C_DOCUMENT_IMAGE.name as image_name,C_DOCUMENT_IMAGE.DESCRIPTION as image_description,C_DOCUMENT_IMAGE.IS_IMAGE,C_DOCUMENT_IMAGE."TYPE" as image_type,C_DOCUMENT_IMAGE.orderer,C_DOCUMENT_IMAGE.DOCIMGNO,STGROUPS.DISPLAY_TEXT as stock_group, 
(Octet_Length(C_DOCUMENT_IMAGE.BITS) / 1024.0) AS doc_size
from
stmaster
left join STOCK_IMAGE on stmaster.stockno = stock_image.stockno
left join C_DOCUMENT_IMAGE on (STOCK_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO)
left join STGROUPS on (stmaster.GROUPNO = STGROUPS.GROUPNO)
order by stockno asc,C_DOCUMENT_IMAGE.ORDERER asc
]]></sql>
                ' Value returns the CDATA text of the XML literal, so the SQL can span lines
                ' without escaping quotes.
                Return sql.Value
            End Get
        End Property

        ''' <summary>
        ''' Counts the rows of the same select by wrapping it as a derived table. The count matches
        ''' the row count of __SQL_Select_All only while both texts stay identical, so edit them
        ''' together.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                Dim sql = <sql><![CDATA[SELECT count(*) FROM (select stmaster.stockno,stcode,description1,stmaster.IS_WEB,STOCK_IMAGE.ext_url,C_DOCUMENT_IMAGE.name as image_name,C_DOCUMENT_IMAGE.DESCRIPTION as image_description,C_DOCUMENT_IMAGE.IS_IMAGE,C_DOCUMENT_IMAGE."TYPE" as image_type,C_DOCUMENT_IMAGE.orderer,C_DOCUMENT_IMAGE.DOCIMGNO,STGROUPS.DISPLAY_TEXT as stock_group, 
(Octet_Length(C_DOCUMENT_IMAGE.BITS) / 1024.0) AS doc_size
from
stmaster
left join STOCK_IMAGE on stmaster.stockno = stock_image.stockno
left join C_DOCUMENT_IMAGE on (STOCK_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO)
left join STGROUPS on (stmaster.GROUPNO = STGROUPS.GROUPNO)
order by stockno asc,C_DOCUMENT_IMAGE.ORDERER asc
)]]></sql>
                ' Returns the text with the closing parenthesis of the derived table included.
                Return sql.Value
            End Get
        End Property

    End Class


End Namespace
