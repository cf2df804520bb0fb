' Maps one row of ST_ORDER_IMAGE, linking an order to a document image through two nullable
' foreign-key numbers. Each link has a raw number property and a lazily loaded object property:
' setting the number clears the cached object, and setting the object writes its primary key back
' into the number. Rows come in from a data reader or a dictionary and go out as a dictionary,
' writing the backing fields directly, so hydration skips PropertyModify, existence checks and
' change notifications. Loading related objects needs the inherited _ddx context; without it,
' loads return silently or throw depending on __AutoLoad.
Imports melredor.Common
Imports melredor.Stock
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock

''' <summary>
''' Only the three key numbers carry DataMember; Order and Docimg are excluded from both
''' serializers, so serializing never triggers a lazy load.
''' </summary>
<Serializable, DataContract> _
Public Class St_Order_Image
    Inherits DDbase
    
    ''' <summary>
    ''' Starts with no related objects cached, so the first read of Order or Docimg goes through the
    ''' load path.
    ''' </summary>
    Sub New()

        _Order = Nothing
    
        _Docimg = Nothing
    
    End Sub
    
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __table As String
        Get
            __table = "ST_ORDER_IMAGE"
        End Get
    End Property

    <IgnoreDataMember> _
    Public Overrides Property __primarykey As Object
        Get
            ' Generic base-class code reads and writes the key through orderimageno, so a write
            ' through __primarykey gets that setter's change tracking.
            __primarykey = orderimageno
        End Get
        Set(ByVal value As Object)
            orderimageno = value
        End Set
    End Property

    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            __pkcolname = "orderimageno"
        End Get
    End Property
    
    
    Public ReadOnly Property orderimageno_NiceID As String
        Get
            Return orderimageno.ToString
        End Get
    End Property
    
    Private _orderimageno As Int32
    <DataMember> _
    Public Overridable Property orderimageno() As Int32
        Get
            Return _orderimageno
        End Get
        Set(ByVal value As Int32)
            Dim _isNew As Boolean = False
            ' PropertyModify may replace the incoming value before the comparison; only a final
            ' value that differs from the stored one is recorded and notified, so assigning the
            ' same number twice raises nothing.
            value = PropertyModify("orderimageno", value)
            If _orderimageno <> value Then
                _isNew = True
            End If
            If _isNew Then
                _orderimageno = value
                PropertyHasChanged("orderimageno")
            End If
        End Set
    End Property
    
    Private _orderno As Nullable(Of Int32)
    <DataMember> _
    Public Overridable Property orderno() As Nullable(Of Int32)
        Get
            Return _orderno
        End Get
        Set(ByVal value As Nullable(Of Int32))
            ' Zero counts as no order: assigning 0 stores Nothing, so 0 and Nothing mean the same
            ' empty link.
            If  value = 0 Then value = Nothing
            Dim _isNew As Boolean = False
            value = PropertyModify("orderno", value)
            ' A change is seen for 5 to Nothing or 5 to 7; 5 to 5 and Nothing to Nothing are not
            ' changes.
            If Not value.HasValue AndAlso _orderno.HasValue Then 
                _isNew = True
            ElseIf Not value.Equals(_orderno) Then
                _isNew = True
            End If 
            If _isNew Then
                ' The existence check runs only with a context, a non-null key, no load in
                ' progress and __checkForeignExists on; otherwise any number is accepted. It
                ' throws before any field is touched, so a rejected key leaves the old key and
                ' cached Order as they were.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.[Exists](Of Global.melredor.Stock.St_Order)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("ST_ORDER #{0} Does Not Exist In Database [St_Order_Image]", value))
                End If
                ' Dropping the cached object makes the next Order read load the row for the new
                ' key.
                _Order = Nothing
                _orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property

    Private _Order As Global.melredor.Stock.St_Order 
    <IgnoreDataMember, JsonIgnore, System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Order() As Global.melredor.Stock.St_Order
        Get
            ' A null key returns Nothing without calling the loader, even when __AutoLoad is off.
            If Not _orderno.HasValue Then
                Return Nothing
            End If
            If _Order Is Nothing Then
                If __AutoLoad Then
                    ' If _ddx is not set, loadOrder returns quietly under __AutoLoad, and this
                    ' getter then returns Nothing.
                    loadOrder()
                Else
                    Throw new Exception("Attempted to access Order before calling loadOrder [ST_ORDER]")
                End If
            End If
            Return _Order
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing rather than an empty string when there is no order key.
    ''' </summary>
    Public ReadOnly Property orderno_NiceID As String
        Get
            If Not orderno.HasValue Then Return Nothing
            Return orderno.ToString
        End Get
    End Property

    Public Function isloadedOrder() As Boolean
        If _Order Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadOrder()
        _Order = Nothing
    End Sub

    Public Sub loadOrder(Optional reload As Boolean = false, Optional cached As Boolean = false)
        Dim ddx = _ddx
        If ddx Is Nothing Then 
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadOrder")
            End If
        End If
        If Not _orderno.HasValue Then
            _Order = Nothing
            Exit Sub
        End If

        ' Loads when nothing is cached, when forced, or when the cached object's key no longer
        ' matches _orderno, as after _FromDictionary changes the key without clearing _Order.
        If _Order Is Nothing OrElse reload OrElse (Not _Order Is Nothing AndAlso _Order.__primarykey <> _orderno) Then
            ' The cached flag only chooses between LoadCached and Load; the same key is passed to
            ' both.
            If cached Then
                _Order = ddx.LoadCached(Of Global.melredor.Stock.St_Order)(_orderno)
            Else
                _Order = ddx.Load(Of Global.melredor.Stock.St_Order)(_orderno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Links an object directly, skipping PropertyModify and the existence check. With _orderno 5
    ''' and an object whose key is 5, no notification is raised even if it is a different instance;
    ''' with key 7, _orderno becomes 7 and orderno is notified. Passing Nothing clears the key and
    ''' always notifies.
    ''' </summary>
    Public Sub setOrder(ob As Global.melredor.Stock.St_Order)
        Dim _changed As Boolean
        ' Reads Order only when already loaded, so this comparison never triggers a load or the
        ' not-loaded exception.
        If isloadedOrder() Then
            _changed = Not Order Is ob
        Else
            _changed = True
        End If
        _Order = ob
        If ob Is Nothing Then
            _orderno = Nothing
        Else
            If _orderno.HasValue AndAlso (_orderno = ob.__primarykey) Then
                _changed = False
            Else
                _orderno = ob.__primarykey
                _changed = True
            End If
        End If
        If _changed Then
            PropertyHasChanged("orderno")
        End If
    End Sub
    
    Private _docimgno As Nullable(Of Int32)
    <DataMember> _
    Public Overridable Property docimgno() As Nullable(Of Int32)
        Get
            Return _docimgno
        End Get
        Set(ByVal value As Nullable(Of Int32))
            ' Same rules as orderno: 0 is stored as Nothing, changes are detected by value, and
            ' the C_Document_Image existence check runs under the same conditions.
            If  value = 0 Then value = Nothing
            Dim _isNew As Boolean = False
            value = PropertyModify("docimgno", value)
            If Not value.HasValue AndAlso _docimgno.HasValue Then 
                _isNew = True
            ElseIf Not value.Equals(_docimgno) Then
                _isNew = True
            End If 
            If _isNew Then
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.[Exists](Of C_Document_Image)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [St_Order_Image]", value))
                End If
                ' Clears the cached image so Docimg reloads for the new key.
                _Docimg = Nothing
                _docimgno = value
                PropertyHasChanged("docimgno")
            End If
        End Set
    End Property

    Private _Docimg As C_Document_Image 
    <System.ComponentModel.Browsable(True), JsonIgnore, IgnoreDataMember> _
    Public Overridable ReadOnly Property Docimg() As C_Document_Image
        Get
            If Not _docimgno.HasValue Then
                Return Nothing
            End If
            ' Follows the same order as Order: null key gives Nothing, otherwise load under
            ' __AutoLoad or throw.
            If _Docimg Is Nothing Then
                If __AutoLoad Then
                    loadDocimg()
                Else
                    Throw new Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
                End If
            End If
            Return _Docimg
        End Get
    End Property

    Public ReadOnly Property docimgno_NiceID As String
        Get
            If Not docimgno.HasValue Then Return Nothing
            Return docimgno.ToString
        End Get
    End Property

    Public Function isloadedDocimg() As Boolean
        If _Docimg Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadDocimg()
        _Docimg = Nothing
    End Sub

    Public Sub loadDocimg(Optional reload As Boolean = false, Optional cached As Boolean = false)
        Dim ddx = _ddx
        If ddx Is Nothing Then 
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadDocimg")
            End If
        End If
        If Not _docimgno.HasValue Then
            _Docimg = Nothing
            Exit Sub
        End If

        ' Reloads on empty cache, force, or a cached image whose key differs from _docimgno.
        If _Docimg Is Nothing OrElse reload OrElse (Not _Docimg Is Nothing AndAlso _Docimg.__primarykey <> _docimgno) Then
            If cached Then
                _Docimg = ddx.LoadCached(Of C_Document_Image)(_docimgno)
            Else
                _Docimg = ddx.Load(Of C_Document_Image)(_docimgno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors setOrder: a matching existing key suppresses the notification, a new key or Nothing
    ''' raises it for docimgno.
    ''' </summary>
    Public Sub setDocimg(ob As C_Document_Image)
        Dim _changed As Boolean
        If isloadedDocimg() Then
            _changed = Not Docimg Is ob
        Else
            _changed = True
        End If
        _Docimg = ob
        If ob Is Nothing Then
            _docimgno = Nothing
        Else
            If _docimgno.HasValue AndAlso (_docimgno = ob.__primarykey) Then
                _changed = False
            Else
                _docimgno = ob.__primarykey
                _changed = True
            End If
        End If
        If _changed Then
            PropertyHasChanged("docimgno")
        End If
    End Sub
    
    
    ''' <summary>
    ''' Field names and types handed to SanitizeDictionary; Order and Docimg are listed with the
    ''' key's type, Nullable Int32, alongside the raw key names.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(3)
        d("orderimageno") = GetType(Int32)
        d("orderno") = GetType(Nullable(Of Int32))
        d("Order") = GetType(Nullable(Of Int32))
        d("docimgno") = GetType(Nullable(Of Int32))
        d("Docimg") = GetType(Nullable(Of Int32))
        Return d
    End Function
    
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Keys missing from dict leave their fields unchanged and DBNull clears them. Cached Order and
    ''' Docimg are not cleared here; loadOrder and loadDocimg notice the key mismatch and reload.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("orderimageno", o) Then
            If o Is DBNull.Value Then
                ' Assigning Nothing to an Int32 stores 0.
                _orderimageno = Nothing
            Else
                _orderimageno = CInt(o)
            End If
        End If
        If dict.TryGetValue("orderno", o) Then ' Nullable Int
            If o Is DBNull.Value Then
                _orderno = Nothing
            Else
                ' DirectCast accepts a boxed Int32 or Nothing; a boxed value of another numeric
                ' type, such as Long, throws InvalidCastException unless sanitizing has converted
                ' it.
                _orderno = DirectCast(o, Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("docimgno", o) Then ' Nullable Int
            If o Is DBNull.Value Then
                _docimgno = Nothing
            Else
                _docimgno = DirectCast(o, Nullable(Of Int32))
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Only the three key numbers are written; a null key boxes to Nothing, not DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(3)
        dict("orderimageno") = _orderimageno
        dict("orderno") = _orderno
        dict("docimgno") = _docimgno
        Return dict
    End Function
    
    ''' <summary>
    ''' colidx maps column names to reader ordinals; columns the query did not return are skipped
    ''' and keep their current values.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Int32))
        ' Nothing for an Int32 is 0, a placeholder that TryGetValue overwrites.
        Dim i As Int32 = Nothing
        If colidx.TryGetValue("orderimageno",i) Then
            If reader.IsDBNull(i) Then
                _orderimageno = Nothing
            Else
                _orderimageno =  reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("orderno",i) Then
            If reader.IsDBNull(i) Then
                _orderno = Nothing
            Else
                _orderno =  reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("docimgno",i) Then
            If reader.IsDBNull(i) Then
                _docimgno = Nothing
            Else
                _docimgno =  reader.GetInt32(i)
            End If
        End If
    End Sub
    
End Class

End Namespace
