' Maps one row of the ST_BOM_PRODUCTION_RUN_COMPONENT table to an object keyed by
' prodruncomponentno. The row links to a bill of material, a production run, a stock master
' record, a unit price row and a warehouse, and also holds copied description texts, an ordering
' number and four quantities. Each property setter normalises its value where the type calls for
' it: a zero key becomes null, strings are truncated and decimals are clamped. The setter then
' passes the value through PropertyModify, compares it with the stored field, and stores it and
' calls PropertyHasChanged only when it really changed. Each foreign key also has a lazily loaded
' object cached in a private field, and the load, set and unload methods keep that key and object
' in step through the _ddx context. Rows enter through _FromSQLReader or _FromDictionary and leave
' through _ToDictionary, and all three work on the backing fields directly.
Imports melredor.Stock
Imports System.Runtime.Serialization

Namespace DD.Stock

    ''' <summary>
    ''' Primary Key: prodruncomponentno
    ''' </summary>
    <Serializable, DataContract()> Public Class St_Bom_Production_Run_Component
        Inherits DDbase

#Region " Properties "


        ''' <summary>
        ''' Overrides the DDbase member with the fixed table name. IgnoreDataMember keeps it, like
        ''' the other double-underscore members, out of the data contract, so serialized copies
        ''' carry only the column properties.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
            Get
                Return "ST_BOM_PRODUCTION_RUN_COMPONENT"
            End Get
        End Property

        ''' <summary>
        ''' Exposes the key as Object for code that works through DDbase. The setter goes through
        ''' the typed prodruncomponentno property, so PropertyModify and change notification still
        ''' apply. The incoming Object is converted to Integer by Visual Basic's implicit
        ''' conversion.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides Property __primarykey As Object
            Get
                Return prodruncomponentno
            End Get
            Set(value As Object)
                prodruncomponentno = value
            End Set
        End Property

        ''' <summary>
        ''' Matches the key string that _FromDictionary, _ToDictionary and _FromSQLReader use for
        ''' the key column, so a rename must be made in all of those places together.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "prodruncomponentno"
            End Get
        End Property

        ''' <summary>
        ''' The key is a non-nullable Integer, so a row whose key was never set shows as "0" here
        ''' rather than Nothing, unlike the foreign-key NiceID properties.
        ''' </summary>
        Public ReadOnly Property prodruncomponentno_NiceID As String
            Get
                Return prodruncomponentno.ToString
            End Get
        End Property

        '''<summary>
        ''' Primary Key: ProdRunComponentNo, DataType: int, Is Null?: False
        '''</summary>
        <DataMember()> Public Overridable Property prodruncomponentno As Integer
            Get
                Return _prodruncomponentno
            End Get
            Set(ByVal value As Integer)
                ' Unlike the foreign-key setters, there is no zero-to-null step here: the type is
                ' not nullable, so 0 is an ordinary stored value. Example: with 12 stored, setting
                ' 12 again leaves hc False and raises no notification.
                Dim hc As Boolean = False
                ' The comparison below uses the value PropertyModify returns, not the caller's
                ' value. Notification therefore reflects exactly what ends up in the field.
                value = PropertyModify("prodruncomponentno", value)
                If _prodruncomponentno <> value Then
                    hc = True
                End If
                If hc Then
                    _prodruncomponentno = value
                    PropertyHasChanged("prodruncomponentno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing field. _FromDictionary and _FromSQLReader write it directly, without
        ''' PropertyModify or PropertyHasChanged.
        ''' </summary>
        Dim _prodruncomponentno As Integer

        '''<summary>
        ''' DataType: int, Is Null?: True
        '''</summary>
        <DataMember()> Public Overridable Property bomno As Nullable(Of Integer)
            Get
                Return _bomno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Treats 0 as "no link". For a Nullable, value = 0 yields Nothing when value is
                ' null, and If treats that as False, so only an actual 0 is replaced. Example:
                ' setting bomno to 0 when it is already Nothing ends with no change and no
                ' notification.
                If value = 0 Then value = Nothing
                Dim hc As Boolean = False
                value = PropertyModify("bomno", value)
                ' Handles null separately because Equals on the new value decides only the
                ' non-null case. Example: stored Nothing, new 5 gives Equals False, so hc becomes
                ' True. Stored 5, new 5 gives no change.
                If value Is Nothing Then
                    If _bomno IsNot Nothing Then
                        hc = True
                    End If
                ElseIf Not value.Equals(_bomno) Then
                    hc = True
                End If
                If hc Then
                    ' The existence lookup runs only when a context is attached, the new key is
                    ' not null, the context is not loading and __checkForeignExists is True.
                    ' AndAlso stops before Exists when the earlier tests fail. Because the throw
                    ' comes before any assignment, a rejected key leaves the old key and cached
                    ' object in place.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                        If _ddx._loading = False And __checkForeignExists = True AndAlso _ddx.Exists(Of Global.melredor.Stock.St_Bill_Of_Material)(value) = False Then
                            Throw New DatabaseNotFoundException(String.Format("ST_BILL_OF_MATERIAL #{0} Does Not Exist In Database [St_Bom_Production_Run_Component]", value))
                        End If
                    End If
                    ' Dropping the cached object makes the next Bom read fetch the row for the new
                    ' key instead of returning the one that belonged to the old key.
                    _Bom = Nothing
                    _bomno = value
                    PropertyHasChanged("bomno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null here means no bill-of-material link. The loaders write it without the
        ''' zero-to-null step, so a 0 read from the database stays 0 until it is set through the
        ''' property.
        ''' </summary>
        Dim _bomno As Nullable(Of Integer)

        ''' <summary>
        ''' Retrieves the item that this child object links to. (FK_TO_PKEY)
        ''' </summary>
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), IgnoreDataMember()> Public Overridable ReadOnly Property Bom As Global.melredor.Stock.St_Bill_Of_Material
            Get
                ' A null key short-circuits to Nothing before the cache or __AutoLoad are looked
                ' at, so reading Bom on an unlinked row never loads or throws.
                If _bomno Is Nothing Then
                    Return Nothing
                End If
                If _Bom Is Nothing Then
                    ' With __AutoLoad on, an empty cache triggers loadBom. If no context is
                    ' attached, loadBom returns silently and this getter then returns Nothing
                    ' rather than throwing.
                    If __AutoLoad Then
                        loadBom()
                    Else
                        ' With __AutoLoad off, callers must call loadBom or setBom before reading
                        ' Bom; otherwise this exception is raised even though the key is set.
                        Throw New Exception("Attempted to access Bom before calling loadBom [ST_BILL_OF_MATERIAL]")
                    End If
                End If
                Return _Bom
            End Get
        End Property
        ''' <summary>
        ''' Cache for the linked bill of material. loadBom and setBom fill it; the bomno setter and
        ''' unloadBom clear it.
        ''' </summary>
        Dim _Bom As St_Bill_Of_Material = Nothing

        ''' <summary>
        ''' Reads through the property, so a null key returns Nothing, not an empty string, letting
        ''' callers tell "no link" apart from a value.
        ''' </summary>
        Public ReadOnly Property bomno_NiceID As String
            Get
                If bomno Is Nothing Then
                    Return Nothing
                End If
                Return bomno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Tests only whether an object is cached. It neither compares that object's key with
        ''' _bomno nor triggers loading, which is why setBom can call it safely before touching Bom.
        ''' </summary>
        Function isloadedBom() As Boolean
            If _Bom Is Nothing Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Keeps the key and drops only the object. The next Bom read then either reloads or
        ''' throws, depending on __AutoLoad.
        ''' </summary>
        Sub unloadBom()
            _Bom = Nothing
        End Sub

        Sub loadBom(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The related row is fetched through the attached context. Without one, the method
            ' returns quietly under __AutoLoad, which serves the lazy getter, and throws otherwise
            ' so an explicit load is not silently skipped.
            Dim myctx As MelreDorContext = _ddx
            If myctx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadBom")
            End If
            ' A null key clears any stale cached object instead of loading, so Bom and bomno
            ' cannot disagree after this call.
            If _bomno Is Nothing Then
                _Bom = Nothing
                Return
            End If
            ' Skips the fetch when the cached object's key already equals _bomno and reload is
            ' False. Example: _bomno 7 with a cached key of 7 returns at once; the same call with
            ' reload True fetches key 7 again.
            If _Bom IsNot Nothing Then
                If reload = False Then
                    If _Bom IsNot Nothing AndAlso _Bom.__primarykey = _bomno Then
                        Return
                    End If
                End If
            End If
            ' The cached flag only chooses between LoadCached and Load on the context. Whatever
            ' that call returns is stored as is and becomes the value of Bom.
            If cached Then
                _Bom = myctx.LoadCached(Of Global.melredor.Stock.St_Bill_Of_Material)(_bomno)
            Else
                _Bom = myctx.Load(Of Global.melredor.Stock.St_Bill_Of_Material)(_bomno)
            End If
        End Sub

        ''' <summary>
        ''' Assigns the object and the key together, bypassing the bomno setter. That means no
        ''' PropertyModify, no zero-to-null step and no existence check run for keys set this way.
        ''' </summary>
        Sub setBom(ob As Global.melredor.Stock.St_Bill_Of_Material)
            Dim hc As Boolean
            ' Calls isloadedBom first so that reading Bom here can neither trigger an automatic
            ' load nor raise the "before calling loadBom" exception. When nothing is cached, the
            ' call counts as a change.
            If isloadedBom() Then
                hc = (Bom IsNot ob)
            Else
                hc = True
            End If
            _Bom = ob
            ' Passing Nothing unlinks the row: the key is cleared along with the object, and
            ' notification follows whenever hc was set above.
            If ob Is Nothing Then
                _bomno = Nothing
            Else
                ' A matching key cancels notification even if the object instance differs.
                ' Example: cached A with key 7, then setBom(B) where B also has key 7, stores B
                ' but raises nothing, because the persisted key is unchanged.
                If _bomno IsNot Nothing AndAlso _bomno = ob.__primarykey Then
                    hc = False
                Else
                    _bomno = ob.__primarykey
                    hc = True
                End If
            End If
            If hc Then
                ' Notification is raised under the key's name, bomno, because the key is the value
                ' that is persisted and serialized.
                PropertyHasChanged("bomno")
            End If
        End Sub

        '''<summary>
        ''' DataType: int, Is Null?: True
        '''</summary>
        <DataMember()> Public Overridable Property prodrunno As Nullable(Of Integer)
            Get
                Return _prodrunno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Same zero-to-null rule as bomno: setting prodrunno to 0 unlinks the production
                ' run.
                If value = 0 Then value = Nothing
                Dim hc As Boolean = False
                value = PropertyModify("prodrunno", value)
                If value Is Nothing Then
                    If _prodrunno IsNot Nothing Then
                        hc = True
                    End If
                ElseIf Not value.Equals(_prodrunno) Then
                    hc = True
                End If
                If hc Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                        ' Rejects a production-run key that the context cannot find. This check is
                        ' skipped while loading or when __checkForeignExists is False, so bulk
                        ' loads do not pay for a lookup per row.
                        If _ddx._loading = False And __checkForeignExists = True AndAlso _ddx.Exists(Of Global.melredor.Stock.St_Bom_Production_Run)(value) = False Then
                            Throw New DatabaseNotFoundException(String.Format("ST_BOM_PRODUCTION_RUN #{0} Does Not Exist In Database [St_Bom_Production_Run_Component]", value))
                        End If
                    End If
                    ' Clears the cached run so Prodrun follows the new key on its next read.
                    _Prodrun = Nothing
                    _prodrunno = value
                    PropertyHasChanged("prodrunno")
                End If
            End Set
        End Property
        Dim _prodrunno As Nullable(Of Integer)

        ''' <summary>
        ''' Retrieves the item that this child object links to. (FK_TO_PKEY)
        ''' </summary>
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), IgnoreDataMember()> Public Overridable ReadOnly Property Prodrun As Global.melredor.Stock.St_Bom_Production_Run
            Get
                ' Returns Nothing for an unlinked row. Otherwise it returns the cached run, loads
                ' it under __AutoLoad, or throws.
                If _prodrunno Is Nothing Then
                    Return Nothing
                End If
                If _Prodrun Is Nothing Then
                    If __AutoLoad Then
                        loadProdrun()
                    Else
                        Throw New Exception("Attempted to access Prodrun before calling loadProdrun [ST_BOM_PRODUCTION_RUN]")
                    End If
                End If
                Return _Prodrun
            End Get
        End Property
        Dim _Prodrun As St_Bom_Production_Run = Nothing

        Public ReadOnly Property prodrunno_NiceID As String
            Get
                If prodrunno Is Nothing Then
                    Return Nothing
                End If
                Return prodrunno.ToString
            End Get
        End Property

        ''' <summary>
        ''' True whenever a run object is cached, regardless of whether its key still matches
        ''' _prodrunno.
        ''' </summary>
        Function isloadedProdrun() As Boolean
            If _Prodrun Is Nothing Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Only the cached object is released; _prodrunno is kept.
        ''' </summary>
        Sub unloadProdrun()
            _Prodrun = Nothing
        End Sub

        ''' <summary>
        ''' Same order as loadBom: check the context, clear on a null key, skip when the cached key
        ''' matches unless reload is True, then fetch through LoadCached or Load.
        ''' </summary>
        Sub loadProdrun(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim myctx As MelreDorContext = _ddx
            If myctx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadProdrun")
            End If
            If _prodrunno Is Nothing Then
                _Prodrun = Nothing
                Return
            End If
            If _Prodrun IsNot Nothing Then
                If reload = False Then
                    If _Prodrun IsNot Nothing AndAlso _Prodrun.__primarykey = _prodrunno Then
                        Return
                    End If
                End If
            End If
            If cached Then
                _Prodrun = myctx.LoadCached(Of Global.melredor.Stock.St_Bom_Production_Run)(_prodrunno)
            Else
                _Prodrun = myctx.Load(Of Global.melredor.Stock.St_Bom_Production_Run)(_prodrunno)
            End If
        End Sub

        ''' <summary>
        ''' Links a run object directly. Its __primarykey becomes _prodrunno without passing through
        ''' the prodrunno setter's checks.
        ''' </summary>
        Sub setProdrun(ob As Global.melredor.Stock.St_Bom_Production_Run)
            Dim hc As Boolean
            If isloadedProdrun() Then
                hc = (Prodrun IsNot ob)
            Else
                hc = True
            End If
            _Prodrun = ob
            If ob Is Nothing Then
                _prodrunno = Nothing
            Else
                ' A key equal to the current one suppresses notification. Example: _prodrunno 3
                ' and ob with key 3 leaves hc False.
                If _prodrunno IsNot Nothing AndAlso _prodrunno = ob.__primarykey Then
                    hc = False
                Else
                    _prodrunno = ob.__primarykey
                    hc = True
                End If
            End If
            If hc Then
                PropertyHasChanged("prodrunno")
            End If
        End Sub

        '''<summary>
        ''' DataType: int, Is Null?: True
        '''</summary>
        <DataMember()> Public Overridable Property stockno As Nullable(Of Integer)
            Get
                Return _stockno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Same zero-to-null rule, so a stock number of 0 means the row has no stock master
                ' link.
                If value = 0 Then value = Nothing
                Dim hc As Boolean = False
                value = PropertyModify("stockno", value)
                If value Is Nothing Then
                    If _stockno IsNot Nothing Then
                        hc = True
                    End If
                ElseIf Not value.Equals(_stockno) Then
                    hc = True
                End If
                If hc Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                        ' Looks up Stmaster before accepting a new non-null stockno. A missing row
                        ' raises DatabaseNotFoundException and the old stockno stays in place.
                        If _ddx._loading = False And __checkForeignExists = True AndAlso _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) = False Then
                            Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [St_Bom_Production_Run_Component]", value))
                        End If
                    End If
                    ' The cached Stmaster is dropped so Stock does not keep showing the previous
                    ' item.
                    _Stock = Nothing
                    _stockno = value
                    PropertyHasChanged("stockno")
                End If
            End Set
        End Property
        Dim _stockno As Nullable(Of Integer)

        ''' <summary>
        ''' Retrieves the item that this child object links to. (FK_TO_PKEY)
        ''' </summary>
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), IgnoreDataMember()> Public Overridable ReadOnly Property Stock As Global.melredor.Stock.Stmaster
            Get
                ' The getter keeps the same contract as Bom: Nothing for a null key, and a lazy
                ' load or exception when nothing is cached.
                If _stockno Is Nothing Then
                    Return Nothing
                End If
                If _Stock Is Nothing Then
                    If __AutoLoad Then
                        loadStock()
                    Else
                        Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
                    End If
                End If
                Return _Stock
            End Get
        End Property
        Dim _Stock As Stmaster = Nothing

        Public ReadOnly Property stockno_NiceID As String
            Get
                If stockno Is Nothing Then
                    Return Nothing
                End If
                Return stockno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Reports only whether a Stmaster object is cached.
        ''' </summary>
        Function isloadedStock() As Boolean
            If _Stock Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Sub unloadStock()
            _Stock = Nothing
        End Sub

        ''' <summary>
        ''' Loads the Stmaster for _stockno. Reload True forces a fresh fetch even when the cached
        ''' object's key already matches.
        ''' </summary>
        Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim myctx As MelreDorContext = _ddx
            If myctx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadStock")
            End If
            If _stockno Is Nothing Then
                _Stock = Nothing
                Return
            End If
            If _Stock IsNot Nothing Then
                If reload = False Then
                    If _Stock IsNot Nothing AndAlso _Stock.__primarykey = _stockno Then
                        Return
                    End If
                End If
            End If
            If cached Then
                _Stock = myctx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
            Else
                _Stock = myctx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
            End If
        End Sub

        ''' <summary>
        ''' Sets _Stock and _stockno as a pair. Notification is raised under stockno only when the
        ''' key actually changes or nothing was cached before.
        ''' </summary>
        Sub setStock(ob As Global.melredor.Stock.Stmaster)
            Dim hc As Boolean
            If isloadedStock() Then
                hc = (Stock IsNot ob)
            Else
                hc = True
            End If
            _Stock = ob
            If ob Is Nothing Then
                _stockno = Nothing
            Else
                If _stockno IsNot Nothing AndAlso _stockno = ob.__primarykey Then
                    hc = False
                Else
                    _stockno = ob.__primarykey
                    hc = True
                End If
            End If
            If hc Then
                PropertyHasChanged("stockno")
            End If
        End Sub

        '''<summary>
        ''' DataType: int, Is Null?: True
        '''</summary>
        <DataMember()> Public Overridable Property unitno As Nullable(Of Integer)
            Get
                Return _unitno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Same zero-to-null rule for the unit price link.
                If value = 0 Then value = Nothing
                Dim hc As Boolean = False
                value = PropertyModify("unitno", value)
                If value Is Nothing Then
                    If _unitno IsNot Nothing Then
                        hc = True
                    End If
                ElseIf Not value.Equals(_unitno) Then
                    hc = True
                End If
                If hc Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                        ' The unit key is checked against Stock_Unit_Price, not against any unit
                        ' table. The message names STOCK_UNIT_PRICE accordingly.
                        If _ddx._loading = False And __checkForeignExists = True AndAlso _ddx.Exists(Of Global.melredor.Stock.Stock_Unit_Price)(value) = False Then
                            Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [St_Bom_Production_Run_Component]", value))
                        End If
                    End If
                    ' Clears the cached unit price row so Unit follows the new key.
                    _Unit = Nothing
                    _unitno = value
                    PropertyHasChanged("unitno")
                End If
            End Set
        End Property
        Dim _unitno As Nullable(Of Integer)

        ''' <summary>
        ''' Retrieves the item that this child object links to. (FK_TO_PKEY)
        ''' </summary>
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), IgnoreDataMember()> Public Overridable ReadOnly Property Unit As Global.melredor.Stock.Stock_Unit_Price
            Get
                ' A null unitno returns Nothing. Otherwise the cached row is returned, or it is
                ' loaded or the access rejected according to __AutoLoad.
                If _unitno Is Nothing Then
                    Return Nothing
                End If
                If _Unit Is Nothing Then
                    If __AutoLoad Then
                        loadUnit()
                    Else
                        Throw New Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
                    End If
                End If
                Return _Unit
            End Get
        End Property
        Dim _Unit As Stock_Unit_Price = Nothing

        Public ReadOnly Property unitno_NiceID As String
            Get
                If unitno Is Nothing Then
                    Return Nothing
                End If
                Return unitno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Reports only whether a Stock_Unit_Price object is cached.
        ''' </summary>
        Function isloadedUnit() As Boolean
            If _Unit Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Sub unloadUnit()
            _Unit = Nothing
        End Sub

        ''' <summary>
        ''' Context check, null-key clear, matching-key skip, then a fetch through LoadCached or
        ''' Load, exactly as in loadBom.
        ''' </summary>
        Sub loadUnit(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim myctx As MelreDorContext = _ddx
            If myctx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadUnit")
            End If
            If _unitno Is Nothing Then
                _Unit = Nothing
                Return
            End If
            If _Unit IsNot Nothing Then
                If reload = False Then
                    If _Unit IsNot Nothing AndAlso _Unit.__primarykey = _unitno Then
                        Return
                    End If
                End If
            End If
            If cached Then
                _Unit = myctx.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
            Else
                _Unit = myctx.Load(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
            End If
        End Sub

        ''' <summary>
        ''' Sets the unit price object and key together, outside the unitno setter's PropertyModify
        ''' and existence checks.
        ''' </summary>
        Sub setUnit(ob As Global.melredor.Stock.Stock_Unit_Price)
            Dim hc As Boolean
            If isloadedUnit() Then
                hc = (Unit IsNot ob)
            Else
                hc = True
            End If
            _Unit = ob
            If ob Is Nothing Then
                _unitno = Nothing
            Else
                If _unitno IsNot Nothing AndAlso _unitno = ob.__primarykey Then
                    hc = False
                Else
                    _unitno = ob.__primarykey
                    hc = True
                End If
            End If
            If hc Then
                PropertyHasChanged("unitno")
            End If
        End Sub

        '''<summary>
        ''' DataType: nvarchar(255), Is Null?: True
        '''</summary>
        <DataMember()> Public Overridable Property stock_description As String
            Get
                Return _stock_description
            End Get
            Set(ByVal value As String)
                ' hc can become True before the comparison below: a truncated value always raises
                ' a notification, even if the first 255 characters equal what is already stored.
                Dim hc As Boolean = False
                If value IsNot Nothing Then
                    ' Keeps the text within the 255 characters of the nvarchar(255) column.
                    ' Example: a 300-character input keeps characters 0 to 254 and drops the
                    ' remaining 45. Nothing is left unchanged.
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        hc = True
                    End If
                End If
                ' PropertyModify receives the already-truncated text, and its result is stored as
                ' returned without a second length check.
                value = PropertyModify("stock_description", value)
                ' Null handling mirrors the nullable keys: changing to Nothing counts as a change
                ' only when something was stored. The comparison with Equals is ordinal and
                ' case-sensitive, so "abc" replacing "ABC" is a change.
                If value Is Nothing Then
                    If _stock_description IsNot Nothing Then
                        hc = True
                    End If
                ElseIf Not value.Equals(_stock_description) Then
                    hc = True
                End If
                If hc Then
                    _stock_description = value
                    PropertyHasChanged("stock_description")
                End If
            End Set
        End Property
        Dim _stock_description As String

        '''<summary>
        ''' DataType: nvarchar(255), Is Null?: True
        '''</summary>
        <DataMember()> Public Overridable Property stock_code As String
            Get
                Return _stock_code
            End Get
            Set(ByVal value As String)
                ' Same 255-character truncation and change rules as stock_description. This value
                ' is held independently of the linked Stmaster and is not refreshed when stockno
                ' changes.
                Dim hc As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        hc = True
                    End If
                End If
                value = PropertyModify("stock_code", value)
                If value Is Nothing Then
                    If _stock_code IsNot Nothing Then
                        hc = True
                    End If
                ElseIf Not value.Equals(_stock_code) Then
                    hc = True
                End If
                If hc Then
                    _stock_code = value
                    PropertyHasChanged("stock_code")
                End If
            End Set
        End Property
        Dim _stock_code As String

        '''<summary>
        ''' DataType: nvarchar(255), Is Null?: True
        '''</summary>
        <DataMember()> Public Overridable Property unit_desription As String
            Get
                Return _unit_desription
            End Get
            Set(ByVal value As String)
                ' Same truncation and change rules. The property name and its notification string
                ' are spelled unit_desription, and the dictionary key and reader column use that
                ' same spelling, so all of them must stay identical.
                Dim hc As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        hc = True
                    End If
                End If
                value = PropertyModify("unit_desription", value)
                If value Is Nothing Then
                    If _unit_desription IsNot Nothing Then
                        hc = True
                    End If
                ElseIf Not value.Equals(_unit_desription) Then
                    hc = True
                End If
                If hc Then
                    _unit_desription = value
                    PropertyHasChanged("unit_desription")
                End If
            End Set
        End Property
        Dim _unit_desription As String

        '''<summary>
        ''' DataType: decimal, Is Null?: False
        '''</summary>
        <DataMember()> Public Overridable Property quantity As Decimal
            Get
                Return _quantity
            End Get
            Set(ByVal value As Decimal)
                Dim hc As Boolean = False
                ' Clamps into the range given by Main.MaxValuePrecisionScale and
                ' Main.MinValuePrecisionScale for 16 and 4. Clamping happens when no context is
                ' attached or the context is not loading. While loading, an out-of-range value
                ' passes through unchanged.
                If value > Main.MaxValuePrecisionScale(16, 4) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(16, 4)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(16, 4) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(16, 4)
                    End If
                End If
                ' PropertyModify runs after clamping, and its result is stored without being
                ' clamped again.
                value = PropertyModify("quantity", value)
                ' Decimal equality is by numeric value, so 1.5 and 1.50 are the same quantity and
                ' raise no notification.
                If _quantity <> value Then
                    hc = True
                End If
                If hc Then
                    _quantity = value
                    PropertyHasChanged("quantity")
                End If
            End Set
        End Property
        Dim _quantity As Decimal

        '''<summary>
        ''' DataType: int, Is Null?: True
        '''</summary>
        <DataMember()> Public Overridable Property warehouseno As Nullable(Of Integer)
            Get
                ' Returns the raw key; Warehouse resolves it to an object.
                Return _warehouseno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Same zero-to-null rule: warehouse 0 means no warehouse.
                If value = 0 Then value = Nothing
                Dim hc As Boolean = False
                value = PropertyModify("warehouseno", value)
                If value Is Nothing Then
                    If _warehouseno IsNot Nothing Then
                        hc = True
                    End If
                ElseIf Not value.Equals(_warehouseno) Then
                    hc = True
                End If
                If hc Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                        ' Rejects a warehouse key that Stock_Warehouse does not hold. The check is
                        ' skipped while loading or when __checkForeignExists is False.
                        If _ddx._loading = False And __checkForeignExists = True AndAlso _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) = False Then
                            Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Bom_Production_Run_Component]", value))
                        End If
                    End If
                    ' Clears the cached warehouse so the next Warehouse read follows the new key.
                    _Warehouse = Nothing
                    _warehouseno = value
                    PropertyHasChanged("warehouseno")
                End If
            End Set
        End Property
        Dim _warehouseno As Nullable(Of Integer)

        ''' <summary>
        ''' Retrieves the item that this child object links to. (FK_TO_PKEY)
        ''' </summary>
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), IgnoreDataMember()> Public Overridable ReadOnly Property Warehouse As Global.melredor.Stock.Stock_Warehouse
            Get
                ' A null warehouseno gives Nothing without touching the context.
                If _warehouseno Is Nothing Then
                    Return Nothing
                End If
                If _Warehouse Is Nothing Then
                    If __AutoLoad Then
                        loadWarehouse()
                    Else
                        Throw New Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
                    End If
                End If
                Return _Warehouse
            End Get
        End Property
        Dim _Warehouse As Stock_Warehouse = Nothing

        Public ReadOnly Property warehouseno_NiceID As String
            Get
                If warehouseno Is Nothing Then
                    Return Nothing
                End If
                Return warehouseno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Reports only whether a Stock_Warehouse object is cached.
        ''' </summary>
        Function isloadedWarehouse() As Boolean
            If _Warehouse Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Sub unloadWarehouse()
            _Warehouse = Nothing
        End Sub

        ''' <summary>
        ''' Loads the warehouse for _warehouseno, with the same context, null-key and matching-key
        ''' rules as the other load methods.
        ''' </summary>
        Sub loadWarehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim myctx As MelreDorContext = _ddx
            If myctx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadWarehouse")
            End If
            If _warehouseno Is Nothing Then
                _Warehouse = Nothing
                Return
            End If
            If _Warehouse IsNot Nothing Then
                If reload = False Then
                    If _Warehouse IsNot Nothing AndAlso _Warehouse.__primarykey = _warehouseno Then
                        Return
                    End If
                End If
            End If
            If cached Then
                _Warehouse = myctx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
            Else
                _Warehouse = myctx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
            End If
        End Sub

        ''' <summary>
        ''' Sets the warehouse object and key together. The warehouse_desription text is not updated
        ''' from the object.
        ''' </summary>
        Sub setWarehouse(ob As Global.melredor.Stock.Stock_Warehouse)
            Dim hc As Boolean
            If isloadedWarehouse() Then
                hc = (Warehouse IsNot ob)
            Else
                hc = True
            End If
            _Warehouse = ob
            If ob Is Nothing Then
                _warehouseno = Nothing
            Else
                If _warehouseno IsNot Nothing AndAlso _warehouseno = ob.__primarykey Then
                    hc = False
                Else
                    _warehouseno = ob.__primarykey
                    hc = True
                End If
            End If
            If hc Then
                PropertyHasChanged("warehouseno")
            End If
        End Sub

        '''<summary>
        ''' DataType: nvarchar(255), Is Null?: True
        '''</summary>
        <DataMember()> Public Overridable Property warehouse_desription As String
            Get
                Return _warehouse_desription
            End Get
            Set(ByVal value As String)
                ' Same 255-character truncation and change rules as the other text columns. The
                ' name is spelled warehouse_desription everywhere it appears, including the
                ' dictionary and reader keys.
                Dim hc As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        hc = True
                    End If
                End If
                value = PropertyModify("warehouse_desription", value)
                If value Is Nothing Then
                    If _warehouse_desription IsNot Nothing Then
                        hc = True
                    End If
                ElseIf Not value.Equals(_warehouse_desription) Then
                    hc = True
                End If
                If hc Then
                    _warehouse_desription = value
                    PropertyHasChanged("warehouse_desription")
                End If
            End Set
        End Property
        Dim _warehouse_desription As String

        '''<summary>
        ''' DataType: int, Is Null?: False
        '''</summary>
        <DataMember()> Public Overridable Property orderer As Integer
            Get
                Return _orderer
            End Get
            Set(ByVal value As Integer)
                ' A plain non-nullable integer with no range or zero handling. Any Integer,
                ' including 0 and negatives, is stored after PropertyModify.
                Dim hc As Boolean = False
                value = PropertyModify("orderer", value)
                If _orderer <> value Then
                    hc = True
                End If
                If hc Then
                    _orderer = value
                    PropertyHasChanged("orderer")
                End If
            End Set
        End Property
        Dim _orderer As Integer

        '''<summary>
        ''' DataType: decimal, Is Null?: False
        '''</summary>
        <DataMember()> Public Overridable Property quantity_raw As Decimal
            Get
                Return _quantity_raw
            End Get
            Set(ByVal value As Decimal)
                Dim hc As Boolean = False
                ' Same clamping as quantity: the bounds apply outside loading, and while loading a
                ' value is stored as given.
                If value > Main.MaxValuePrecisionScale(16, 4) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(16, 4)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(16, 4) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(16, 4)
                    End If
                End If
                value = PropertyModify("quantity_raw", value)
                If _quantity_raw <> value Then
                    hc = True
                End If
                If hc Then
                    _quantity_raw = value
                    PropertyHasChanged("quantity_raw")
                End If
            End Set
        End Property
        Dim _quantity_raw As Decimal

        '''<summary>
        ''' DataType: decimal, Is Null?: False
        '''</summary>
        <DataMember()> Public Overridable Property quantity_final As Decimal
            Get
                Return _quantity_final
            End Get
            Set(ByVal value As Decimal)
                Dim hc As Boolean = False
                ' Same bounds and loading exception as the other quantity columns.
                If value > Main.MaxValuePrecisionScale(16, 4) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(16, 4)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(16, 4) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(16, 4)
                    End If
                End If
                value = PropertyModify("quantity_final", value)
                If _quantity_final <> value Then
                    hc = True
                End If
                If hc Then
                    _quantity_final = value
                    PropertyHasChanged("quantity_final")
                End If
            End Set
        End Property
        Dim _quantity_final As Decimal

        '''<summary>
        ''' DataType: decimal, Is Null?: False
        '''</summary>
        <DataMember()> Public Overridable Property quantity_allocated As Decimal
            Get
                Return _quantity_allocated
            End Get
            Set(ByVal value As Decimal)
                Dim hc As Boolean = False
                ' Same bounds and loading exception. This value is stored independently of
                ' quantity, quantity_raw and quantity_final, and no setter here derives one from
                ' another.
                If value > Main.MaxValuePrecisionScale(16, 4) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(16, 4)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(16, 4) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(16, 4)
                    End If
                End If
                value = PropertyModify("quantity_allocated", value)
                If _quantity_allocated <> value Then
                    hc = True
                End If
                If hc Then
                    _quantity_allocated = value
                    PropertyHasChanged("quantity_allocated")
                End If
            End Set
        End Property
        Dim _quantity_allocated As Decimal

#End Region

#Region " Shared Methods "

        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Maps each column name to its .NET type for SanitizeDictionary. The navigation names
            ' (Bom, Prodrun, Stock, Unit, Warehouse) are mapped to their key type, Nullable(Of
            ' Integer), rather than to the related class.
            Dim v As New Dictionary(Of String, Type)(15)
            v("prodruncomponentno") = GetType(Integer)
            v("bomno") = GetType(Nullable(Of Integer))
            v("Bom") = GetType(Nullable(Of Integer))
            v("prodrunno") = GetType(Nullable(Of Integer))
            v("Prodrun") = GetType(Nullable(Of Integer))
            v("stockno") = GetType(Nullable(Of Integer))
            v("Stock") = GetType(Nullable(Of Integer))
            v("unitno") = GetType(Nullable(Of Integer))
            v("Unit") = GetType(Nullable(Of Integer))
            v("stock_description") = GetType(String)
            v("stock_code") = GetType(String)
            v("unit_desription") = GetType(String)
            v("quantity") = GetType(Decimal)
            v("warehouseno") = GetType(Nullable(Of Integer))
            v("Warehouse") = GetType(Nullable(Of Integer))
            v("warehouse_desription") = GetType(String)
            v("orderer") = GetType(Integer)
            v("quantity_raw") = GetType(Decimal)
            v("quantity_final") = GetType(Decimal)
            v("quantity_allocated") = GetType(Decimal)
            Return v
        End Function

        Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Supplies this class's field-type map to the shared SanitizeDictionary helper and
            ' returns that helper's result unchanged.
            Return SanitizeDictionary(_Fields(), dict)
        End Function

#End Region

#Region " Constructors "

        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' When sanitize is True, the dictionary returned by SanitizeDictionary replaces the
            ' caller's for every lookup below.
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            ' Every key is optional. A missing key leaves its field as it was, so a partial
            ' dictionary updates only the columns it contains. Fields are written directly, with
            ' no PropertyModify, notification, clamping, truncation or existence check.
            Dim tmpv As Object = Nothing
            If dict.TryGetValue("prodruncomponentno", tmpv) Then
                ' DBNull.Value maps to Nothing. For a non-nullable Integer field, Nothing is 0.
                If tmpv Is DBNull.Value Then
                    _prodruncomponentno = Nothing
                Else
                    ' CInt accepts any value Visual Basic can convert, for example a Long or the
                    ' string "12", and throws on text that is not a number.
                    _prodruncomponentno = CInt(tmpv)
                End If
            End If
            If dict.TryGetValue("bomno", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _bomno = Nothing
                Else
                    ' The Object is converted to Nullable(Of Integer) by implicit conversion.
                    ' Unlike the bomno setter, a 0 here is stored as 0, not as null.
                    _bomno = tmpv
                End If
            End If
            If dict.TryGetValue("prodrunno", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _prodrunno = Nothing
                Else
                    _prodrunno = tmpv
                End If
            End If
            If dict.TryGetValue("stockno", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _stockno = Nothing
                Else
                    _stockno = tmpv
                End If
            End If
            If dict.TryGetValue("unitno", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _unitno = Nothing
                Else
                    _unitno = tmpv
                End If
            End If
            If dict.TryGetValue("stock_description", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _stock_description = Nothing
                Else
                    ' CStr converts non-string values to text. No 255-character limit is applied
                    ' on this path.
                    _stock_description = CStr(tmpv)
                End If
            End If
            If dict.TryGetValue("stock_code", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _stock_code = Nothing
                Else
                    _stock_code = CStr(tmpv)
                End If
            End If
            If dict.TryGetValue("unit_desription", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _unit_desription = Nothing
                Else
                    _unit_desription = CStr(tmpv)
                End If
            End If
            If dict.TryGetValue("quantity", tmpv) Then
                If tmpv Is DBNull.Value Then
                    ' DBNull sets the Decimal to Nothing, which is 0D. No range clamp is applied
                    ' on this path.
                    _quantity = Nothing
                Else
                    _quantity = tmpv
                End If
            End If
            If dict.TryGetValue("warehouseno", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _warehouseno = Nothing
                Else
                    _warehouseno = tmpv
                End If
            End If
            If dict.TryGetValue("warehouse_desription", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _warehouse_desription = Nothing
                Else
                    _warehouse_desription = CStr(tmpv)
                End If
            End If
            If dict.TryGetValue("orderer", tmpv) Then
                If tmpv Is DBNull.Value Then
                    ' DBNull gives 0 for this non-nullable Integer.
                    _orderer = Nothing
                Else
                    _orderer = CInt(tmpv)
                End If
            End If
            If dict.TryGetValue("quantity_raw", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _quantity_raw = Nothing
                Else
                    ' Stored through implicit conversion from Object, with no range clamp, unlike
                    ' the quantity_raw setter.
                    _quantity_raw = tmpv
                End If
            End If
            If dict.TryGetValue("quantity_final", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _quantity_final = Nothing
                Else
                    _quantity_final = tmpv
                End If
            End If
            If dict.TryGetValue("quantity_allocated", tmpv) Then
                If tmpv Is DBNull.Value Then
                    _quantity_allocated = Nothing
                Else
                    _quantity_allocated = tmpv
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            ' Writes every backing field under the same keys _FromDictionary reads, so a
            ' dictionary produced here can be fed back in. A null key is boxed as Nothing, not
            ' DBNull.Value. The cached related objects are not included.
            Dim v As New Dictionary(Of String, Object)(15)
            v("prodruncomponentno") = _prodruncomponentno
            v("bomno") = _bomno
            v("prodrunno") = _prodrunno
            v("stockno") = _stockno
            v("unitno") = _unitno
            v("stock_description") = _stock_description
            v("stock_code") = _stock_code
            v("unit_desription") = _unit_desription
            ' Decimals are written as stored, so any value that bypassed clamping through a loader
            ' goes out unchanged.
            v("quantity") = _quantity
            v("warehouseno") = _warehouseno
            v("warehouse_desription") = _warehouse_desription
            v("orderer") = _orderer
            v("quantity_raw") = _quantity_raw
            v("quantity_final") = _quantity_final
            v("quantity_allocated") = _quantity_allocated
            Return v
        End Function

        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            ' colidx maps column names to reader ordinals. A column absent from the query leaves
            ' its field unchanged, so narrow selects fill only what they return.
            Dim tmpidx As Integer = 0
            If colidx.TryGetValue("prodruncomponentno", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _prodruncomponentno = Nothing
                Else
                    ' The typed getters expect the column to hold that type already. GetInt32 is
                    ' used for every integer and key column.
                    _prodruncomponentno = reader.GetInt32(tmpidx)
                End If
            End If
            If colidx.TryGetValue("bomno", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _bomno = Nothing
                Else
                    ' A database 0 is kept as 0 here, because the zero-to-null rule lives only in
                    ' the setter.
                    _bomno = reader.GetInt32(tmpidx)
                End If
            End If
            If colidx.TryGetValue("prodrunno", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _prodrunno = Nothing
                Else
                    _prodrunno = reader.GetInt32(tmpidx)
                End If
            End If
            If colidx.TryGetValue("stockno", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _stockno = Nothing
                Else
                    _stockno = reader.GetInt32(tmpidx)
                End If
            End If
            If colidx.TryGetValue("unitno", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _unitno = Nothing
                Else
                    _unitno = reader.GetInt32(tmpidx)
                End If
            End If
            If colidx.TryGetValue("stock_description", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _stock_description = Nothing
                Else
                    ' GetString reads the full value, with no truncation on this path.
                    _stock_description = reader.GetString(tmpidx)
                End If
            End If
            If colidx.TryGetValue("stock_code", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _stock_code = Nothing
                Else
                    _stock_code = reader.GetString(tmpidx)
                End If
            End If
            If colidx.TryGetValue("unit_desription", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _unit_desription = Nothing
                Else
                    _unit_desription = reader.GetString(tmpidx)
                End If
            End If
            If colidx.TryGetValue("quantity", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _quantity = Nothing
                Else
                    ' The value is capped at Main.MaxValuePrecisionScale(16, 4) with Math.Min.
                    ' Values below it, including any beneath the setter's lower bound, are stored
                    ' as read.
                    _quantity = Math.Min(reader.GetDecimal(tmpidx), Main.MaxValuePrecisionScale(16, 4))
                End If
            End If
            If colidx.TryGetValue("warehouseno", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _warehouseno = Nothing
                Else
                    ' Read directly into the nullable field, with no existence check and no
                    ' notification.
                    _warehouseno = reader.GetInt32(tmpidx)
                End If
            End If
            If colidx.TryGetValue("warehouse_desription", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _warehouse_desription = Nothing
                Else
                    _warehouse_desription = reader.GetString(tmpidx)
                End If
            End If
            If colidx.TryGetValue("orderer", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    ' DBNull gives 0 for this non-nullable Integer.
                    _orderer = Nothing
                Else
                    _orderer = reader.GetInt32(tmpidx)
                End If
            End If
            If colidx.TryGetValue("quantity_raw", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _quantity_raw = Nothing
                Else
                    ' Capped at the same upper bound as quantity.
                    _quantity_raw = Math.Min(reader.GetDecimal(tmpidx), Main.MaxValuePrecisionScale(16, 4))
                End If
            End If
            If colidx.TryGetValue("quantity_final", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _quantity_final = Nothing
                Else
                    ' Capped at the same upper bound. No lower clamp is applied on this path.
                    _quantity_final = Math.Min(reader.GetDecimal(tmpidx), Main.MaxValuePrecisionScale(16, 4))
                End If
            End If
            If colidx.TryGetValue("quantity_allocated", tmpidx) Then
                If reader.IsDBNull(tmpidx) Then
                    _quantity_allocated = Nothing
                Else
                    ' Capped at the same upper bound. The stored value is independent of the other
                    ' three quantities.
                    _quantity_allocated = Math.Min(reader.GetDecimal(tmpidx), Main.MaxValuePrecisionScale(16, 4))
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
