' Holds one WooCommerce shop's connection details and sync options, plus an in-memory table that
' maps local IDs to remote shop IDs, kept separately for each entity type. New settings get their
' defaults from Init. Stored settings come back through FromString, which deserializes the JSON
' and then calls AfterLoad to replace zero or empty values with those same defaults. IsValid
' reports problems by throwing an InvalidBizException at the first missing or conflicting value,
' not by returning a result. Properties marked JsonIgnore are skipped by Newtonsoft when the
' settings are serialized.
Option Explicit On
Option Strict On

Imports Newtonsoft.Json

Namespace Woocommerce
Public Class Settings
    ''' <summary>
    ''' These two constants are the only values StockLevelType takes from Init and AfterLoad, which
    ''' both fall back to AVAILABLE.
    ''' </summary>
    Public Shared ReadOnly StockLevelTypeAVAILABLE As String = "AVAILABLE"
    Public Shared ReadOnly StockLevelTypeUNCOMMITED As String = "UNRESERVED"

    Public Property ShopURL As String

    Public Property consumer_secret As String

    Public Property consumer_key As String

    Public Property ShippingItemStockNo As Nullable(Of Integer) 'so the freight can work

    Public Property DiscountItemStockNo As Nullable(Of Integer) 'so the discount can work

    Public Property BackgroundSyncEnabled As Boolean ''run in the background every X minutes

    Public Property BackgroundSyncInterval As Integer 'time in minutes

    Public Property LastSync As Date 'the last time a background sync happend

    Public Property LastSyncDuration As TimeSpan

    Public ReadOnly Property LastSyncDurationHumanizedString As String
        Get
            Return AppCore.Utils.HumanizeTimeSpan(LastSyncDuration)
        End Get
    End Property

    Public Property OrderImportStartDate As Nullable(Of Date)

    Public Property UpdateStockLevelsBySKU As Boolean

    Public Property UpdatePrices As Boolean

    Public Property ImportOrders As Boolean

    Public Property UpdateOrders As Boolean

    Public Property ExportProducts As Boolean

    Public Property Cleanup As Boolean

    Public Property OrderNumberPrefix As String

    Public Property ImportedPrefix As String 'link entity

    Public Property StockLevelType As String    'AVAILABLE or UNRESERVED

    Public Property OrderImportUseLocalPricing As Boolean

    Public Property StockLevelWarehouseNo As Nullable(Of Integer)

    Public Property PriceListNo As Nullable(Of Integer)

    Public Property PriceLevel As Integer

    Public Property OrderImportUseSICustomerAddress As Boolean = False

    Public Property StockLevelAddAllSupplierStock As Boolean = False

    Public Property Username As String

    Public Property ApplicationPassword As String

    Public Property UseStockLocationPlugin As Boolean = False

    Public Property UseBatching As Boolean = True

    <JsonIgnore>
    Public Property CoreLink As melredor.App.Core_Link_Main

    <JsonIgnore>
    ReadOnly Property SQLItemsWhere As String
        Get
            ' The nullable comparison with 0 yields Nothing when PriceListNo is unset, and OrElse
            ' treats that as False, so the Is Nothing check still decides. For example,
            ' PriceListNo 3 gives "is_web=1 AND isactive=1 AND pricelist3=1".
            If Me.PriceListNo = 0 OrElse Me.PriceListNo Is Nothing Then
                Return "is_web=1 AND isactive=1"
            Else
                Return $"is_web=1 AND isactive=1 AND pricelist{PriceListNo}=1"
            End If
        End Get
    End Property


#Region "Core Link Maps"

    ''' <summary>
    ''' One local-to-remote ID pair; SetMap keeps at most one pair per localID within a type's list.
    ''' </summary>
    Private Class Mapping
        Public localID As Integer 'PK
        Public remoteID As Integer 'PK
    End Class

    'so we can map local melredor IDs to remote Shop IDs 
    Private _mapping As New Dictionary(Of String, List(Of Mapping))

    ''' <summary>
    ''' Upsert keyed on localID: an existing pair gets its remoteID overwritten, otherwise a new
    ''' pair is appended. Two local IDs can still share a remoteID, and GetLocalID then returns the
    ''' first one added.
    ''' </summary>
    Public Sub SetMap(Of T)(localID As Integer, remoteID As Integer)
        Dim map = GetMapList(Of T)()
        For Each v In map
            If v.localID = localID Then
                v.remoteID = remoteID
                Exit Sub
            End If
        Next
        Dim m As New Mapping
        m.localID = localID
        m.remoteID = remoteID
        map.Add(m)
    End Sub

    ''' <summary>
    ''' The key is the full name of T, so each entity type has its own list. Any lookup creates and
    ''' stores an empty list for a type not seen before.
    ''' </summary>
    Private Function GetMapList(Of T)() As List(Of Mapping)
        Dim key = GetType(T).ToString
        If _mapping.ContainsKey(key) = False Then
            _mapping(key) = New List(Of Mapping)
        End If
        Return _mapping(key)
    End Function

    ''' <summary>
    ''' Linear scan in insertion order; when nothing matches, the function falls through and returns
    ''' Nothing.
    ''' </summary>
    Public Function GetLocalID(Of T)(remoteID As Integer) As Nullable(Of Integer)
        Dim map = GetMapList(Of T)()
        For Each v In map
            If v.remoteID = remoteID Then
                Return v.localID
            End If
        Next
    End Function

    Public Function GetRemoteID(Of T)(localID As Integer) As Nullable(Of Integer)
        Dim map = GetMapList(Of T)()
        For Each v In map
            If v.localID = localID Then
                Return v.remoteID
            End If
        Next
    End Function

#End Region

    ''' <summary>
    ''' Defaults for a newly created shop. ExportProducts stays False while stock and price updates
    ''' are True, so the defaults pass the conflict check in IsValid.
    ''' </summary>
    Sub Init()

        Me.UpdateStockLevelsBySKU = True
        Me.ImportOrders = True
        Me.UpdateOrders = True
        Me.UpdatePrices = True
        Me.OrderImportStartDate = Date.Today
        Me.BackgroundSyncEnabled = False
        Me.BackgroundSyncInterval = 30
        Me.LastSync = New Date(2000, 1, 1)

        Me.StockLevelType = StockLevelTypeAVAILABLE
        Me.OrderImportUseLocalPricing = False
        Me.StockLevelWarehouseNo = Nothing
        Me.ExportProducts = False
        Me.Cleanup = False

        Me.PriceLevel = 10
        Me.OrderImportUseSICustomerAddress = False

    End Sub

    ''' <summary>
    ''' Zero or empty values after deserialization are treated as unset and get the Init defaults.
    ''' Only these three values are backfilled; the other Init defaults are not reapplied.
    ''' </summary>
    Sub AfterLoad()
        If Me.BackgroundSyncInterval = 0 Then Me.BackgroundSyncInterval = 30
        If String.IsNullOrEmpty(Me.StockLevelType) Then Me.StockLevelType = StockLevelTypeAVAILABLE
        If Me.PriceLevel = 0 Then Me.PriceLevel = 10
    End Sub

    Public Shared Function FromString(settings_json As String) As Settings
        Dim s = AppCore.DataTransfer.DeSerializeJson(Of Settings)(settings_json)
        s.AfterLoad()
        Return s
    End Function

    ''' <summary>
    ''' The checks run in this order and stop at the first failure, so only one problem is reported
    ''' per call.
    ''' </summary>
    Public Sub IsValid()
        If String.IsNullOrEmpty(Me.ShopURL) Then
            Throw New melredor.InvalidBizException("ShopURL Required")
        End If

        If String.IsNullOrEmpty(Me.consumer_key) Then
            Throw New melredor.InvalidBizException("Key Required")
        End If

        If String.IsNullOrEmpty(Me.consumer_secret) Then
            Throw New melredor.InvalidBizException("Secret Required")
        End If

        If Me.ShippingItemStockNo Is Nothing Then
            Throw New melredor.InvalidBizException("Shipping Item Required")
        End If

        If Me.DiscountItemStockNo Is Nothing Then
            Throw New melredor.InvalidBizException("Discount Item Required")
        End If

        ' Exporting products excludes both level and price updates. For example, UpdatePrices True
        ' with ExportProducts True throws even when UpdateStockLevelsBySKU is False.
        If (Me.UpdateStockLevelsBySKU Or Me.UpdatePrices) And Me.ExportProducts Then
            Throw New melredor.InvalidBizException("Can't Update Levels/Prices AND Export Products")
        End If

        ' Username and application password are required only while the stock location plugin is
        ' enabled.
        If Me.UseStockLocationPlugin Then
            If String.IsNullOrEmpty(Me.Username) Then
                Throw New melredor.InvalidBizException("Username required for stock location plugin")
            End If
            If String.IsNullOrEmpty(Me.ApplicationPassword) Then
                Throw New melredor.InvalidBizException("Application password required for stock location plugin")
            End If
        End If

    End Sub

End Class
End Namespace
