' Holds one row of the ST_BOM_PRODUCTION_RUN table as an editable object, in which each nullable
' id column is paired with a cached related entity. Each setter passes the value through
' PropertyModify, stores it only when it differs, and then calls PropertyHasChanged. Id setters
' also turn zero into no value, may check through the _ddx context that the referenced row exists,
' and drop the cached entity. Related entities come from the loadX methods, from first access when
' __AutoLoad is set, or from setX, which keeps the id in step. _FromDictionary and _FromSQLReader
' fill fields directly and skip every setter rule, and _ToDictionary emits matching keys.
Imports melredor.Utils

Namespace DD.Stock
''' <summary>
''' The class is marked for both binary and data-contract serialization. Under DataContract only
''' members tagged DataMember are written, so the id columns travel while the related entities,
''' tagged IgnoreDataMember and JsonIgnore, stay empty after deserialization until a loadX method or
''' __AutoLoad fills them.
''' </summary>
<System.Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Public Class St_Bom_Production_Run
    Inherits DDbase
    ''' <summary>
    ''' Backing field for the key column; it is written by the prodrunno setter, through
    ''' __primarykey, and directly by the two bulk loaders.
    ''' </summary>
    Private _prodrunno As Integer
    ''' <summary>
    ''' Id of the bill of material; whenever the bomno setter changes it, _Bom is reset to Nothing,
    ''' so the cached entity never outlives a change made through that setter.
    ''' </summary>
    Private _bomno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cache for the entity behind _bomno; it stays Nothing until loadBom, the Bom getter under
    ''' __AutoLoad, or setBom fills it.
    ''' </summary>
    Private _Bom As Global.melredor.Stock.St_Bill_Of_Material = Nothing
    Private _stockno As System.Nullable(Of Integer)
    Private _Stock As Global.melredor.Stock.Stmaster = Nothing
    Private _unitno As System.Nullable(Of Integer)
    Private _Unit As Global.melredor.Stock.Stock_Unit_Price = Nothing
    Private _description As String
    Private _mode As String
    Private _mode_description As String
    ''' <summary>
    ''' Kept within the MinValuePrecisionScale and MaxValuePrecisionScale bounds for precision 12,
    ''' scale 2 whenever it is set through the quantity property while no attached context is
    ''' loading.
    ''' </summary>
    Private _quantity As Decimal
    Private _receiving_warehouseno As System.Nullable(Of Integer)
    Private _Receiving_Warehouse As Global.melredor.Stock.Stock_Warehouse = Nothing
    Private _branchno As System.Nullable(Of Integer)
    Private _Branch As Global.melredor.Common.C_Branches = Nothing
    Private _is_complete As Boolean
    Private _production_date As System.Nullable(Of Date)
    Private _lot_reference As String
    Private _lotno As System.Nullable(Of Integer)
    Private _Lot As Global.melredor.Stock.Stock_Lot = Nothing
    Private _auditno As System.Nullable(Of Integer)
    Private _Audit As C_Audit_Trail = Nothing
    Private _employeeno As System.Nullable(Of Integer)
    Private _Employee As Employees = Nothing
    Private _is_approved As Boolean
    ''' <summary>
    ''' Id of the approving employee; unlike the other ids, its key in the dictionaries and its
    ''' reader column is "approved_by", so input built for _FromDictionary or _FromSQLReader must
    ''' use that name, not "approved_byno".
    ''' </summary>
    Private _approved_byno As System.Nullable(Of Integer)
    Private _Approved_By As Employees = Nothing
    Private _approved_date As System.Nullable(Of Date)
    Private _start_date As System.Nullable(Of Date)
    Private _projectno As System.Nullable(Of Integer)
    Private _Project As C_Projects = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            ' Table name reported through the overridden __table member; IgnoreDataMember keeps it
            ' out of serialized data.
            Return "ST_BOM_PRODUCTION_RUN"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            ' The generic key is read and written through the prodrunno property, so assigning
            ' __primarykey runs PropertyModify and may raise PropertyHasChanged like any other
            ' edit.
            Return prodrunno
        End Get
        Set(value As Object)
            ' CInt converts the boxed key: Nothing becomes 0, and a value that cannot be converted
            ' to Integer throws before the setter runs.
            prodrunno = CInt(value)
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Column name of the key; it matches the "prodrunno" key used by _ToDictionary,
            ' _FromDictionary and _FromSQLReader.
            Return "prodrunno"
        End Get
    End Property

    Public ReadOnly Property prodrunno_NiceID As String
        Get
            ' Plain decimal text of the key, for example "42"; unlike the nullable NiceID
            ' properties it never returns Nothing, and a key of 0 gives "0".
            Return prodrunno.ToString
        End Get
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property prodrunno As Integer
        Get
            Return _prodrunno
        End Get
        Set(value As Integer)
            Dim _changed As Boolean = False


            ' Whatever PropertyModify returns replaces the incoming value, so it is the returned
            ' value that is compared and stored.
            value = PropertyModify("prodrunno", value)

            ' Notification fires only on a real change; assigning 42 when the key is already 42
            ' leaves the object untouched.
            If _prodrunno <> value Then _changed = True

            If _changed = True Then
                _prodrunno = value

                PropertyHasChanged("prodrunno")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property bomno As System.Nullable(Of Integer)
        Get
            Return _bomno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' A zero id is treated as no reference, so bomno = 0 and bomno = Nothing both clear
            ' the link; for example, if _bomno is 5, setting 0 stores no value, clears _Bom and
            ' raises the change.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            ' Normalisation happens before PropertyModify, so the hook receives Nothing rather
            ' than 0.
            value = PropertyModify("bomno", value)


            ' Nullable values are compared in two branches: clearing counts as a change only if an
            ' id was set, and a new id counts only if Equals finds it different, so 7 replacing 7
            ' is ignored while 7 replacing no value is a change.
            If Not value.HasValue Then
                If _bomno.HasValue Then _changed = True
            Else
                If Not value.Equals(_bomno) Then _changed = True
            End If
            If _changed = True Then
                ' The existence check runs only when a data context is attached, the new id is not
                ' empty, the context is not in its _loading state and __checkForeignExists is on;
                ' objects built without a _ddx accept any id unchecked.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    ' The throw happens before any field is written, so a rejected id leaves
                    ' _bomno, _Bom and the change state as they were; the message names the
                    ' referenced table, the id and this class.
                    If Not _ddx.Exists(Of Global.melredor.Stock.St_Bill_Of_Material)(value) Then Throw New DatabaseNotFoundException(String.Format("ST_BILL_OF_MATERIAL #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                ' Dropping the cached entity before storing the id keeps Bom from returning the
                ' object of the previous id; the next access loads it again.
                _Bom = Nothing
                _bomno = value

                ' Raised once per effective change, after both fields are updated, so handlers
                ' already see the new id and an empty cache.
                PropertyHasChanged("bomno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The entity itself is excluded from data-contract and Json.NET output but stays visible to
    ''' property grids through ComponentModel.Browsable.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Bom As Global.melredor.Stock.St_Bill_Of_Material
        Get
            ' With no id there is nothing to load, so Nothing is returned without touching _ddx or
            ' __AutoLoad.
            If Not _bomno.HasValue Then Return Nothing
            ' Loads only when nothing is cached; it does not compare a cached object's key with
            ' _bomno, which matters after _FromDictionary or _FromSQLReader change the id without
            ' clearing _Bom.
            If _Bom Is Nothing Then
                If __AutoLoad Then
                    ' If _ddx is unset, loadBom returns silently under __AutoLoad, so this getter
                    ' can return Nothing even though bomno has a value.
                    loadBom()
                Else
                    ' Without __AutoLoad the caller must call loadBom or setBom first; otherwise
                    ' any read of Bom with an id set throws.
                    Throw New Exception("Attempted to access Bom before calling loadBom [ST_BILL_OF_MATERIAL]")
                End If
            End If
            Return _Bom
        End Get
    End Property
    Public ReadOnly Property bomno_NiceID As String
        Get
            ' Returns Nothing rather than an empty string when no id is set; an id of 12 gives
            ' "12".
            If Not bomno.HasValue Then Return Nothing
            Return bomno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an entity is cached, not whether it matches the current bomno.
    ''' </summary>
    Public Function isloadedBom() As Boolean
        If _Bom Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Drops the cache but keeps the id, so a later Bom read loads again under __AutoLoad or throws
    ''' without it.
    ''' </summary>
    Public Sub unloadBom()
        _Bom = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a new fetch even when the cached entity already matches; cached selects
    ''' ddx.LoadCached instead of ddx.Load, and the data context decides what either one returns.
    ''' </summary>
    Public Sub loadBom(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        ' A missing context is tolerated silently only under __AutoLoad, which is how the Bom
        ' getter can call this without a context; explicit callers without __AutoLoad get an
        ' exception, even when bomno is empty.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBom")
            End If

        End If

        ' No id means no entity, so any cached object is discarded.
        If Not _bomno.HasValue Then
            _Bom = Nothing
        Else
            ' Skips the fetch when not reloading and the cached entity's key equals _bomno; a
            ' cached entity with key 4 while _bomno is 7 falls through and is fetched again for 7.
            If Not _Bom Is Nothing Then
                If Not reload Then
                    If Not _Bom Is Nothing AndAlso _Bom.__primarykey = _bomno Then
                        Exit Sub
                    End If
                End If
            End If
            ' Whatever Load or LoadCached returns, including Nothing, becomes the cache; the
            ' nullable id is cast to Integer, which is safe here because it was just seen to have
            ' a value.
            If cached Then
                _Bom = ddx.LoadCached(Of Global.melredor.Stock.St_Bill_Of_Material)(CType(_bomno, Integer))
            Else
                _Bom = ddx.Load(Of Global.melredor.Stock.St_Bill_Of_Material)(CType(_bomno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Assigns the related entity directly and derives bomno from its key; unlike the bomno setter
    ''' it skips PropertyModify and the existence check, and it stores ob even when the id is
    ''' unchanged.
    ''' </summary>
    Public Sub setBom(ob As Global.melredor.Stock.St_Bill_Of_Material)


        Dim _changed As Boolean = False

        ' The first guess at a change compares references: a different instance, even one with the
        ' same key, or an empty cache counts as changed, and the key test below can still overrule
        ' it; reading Bom here cannot trigger a load because the cache was just seen to be filled.
        If isloadedBom() Then
            If Not Bom Is ob Then _changed = True
        Else
            _changed = True
        End If


        ' The passed object is cached before the id is reconciled, so the id and the cache agree
        ' on every path below.
        _Bom = ob
        ' Passing Nothing clears the id, and since _changed is always True on this path, it
        ' notifies even if no id was set before.
        If ob Is Nothing Then
            _bomno = Nothing
        Else
            ' A matching key means no notification: with _bomno 7 and an object whose key is 7,
            ' the cache is swapped but nothing is raised; a key of 9 stores 9 and notifies.
            If _bomno.HasValue AndAlso _bomno = ob.__primarykey Then
                _changed = False
            Else
                _bomno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        ' __setLocked suppresses only the notification; the id and the cache are still updated.
        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("bomno")
        End If

    End Sub

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property stockno As System.Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' As with bomno, a stockno of 0 is stored as no value before PropertyModify sees it.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            value = PropertyModify("stockno", value)


            If Not value.HasValue Then
                If _stockno.HasValue Then _changed = True
            Else
                If Not value.Equals(_stockno) Then _changed = True
            End If
            If _changed = True Then
                ' The stock record is checked against Stmaster; when _ddx is Nothing this step is
                ' skipped entirely.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    ' A rejected id throws DatabaseNotFoundException naming STMASTER and leaves
                    ' _stockno and _Stock untouched.
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                ' Clearing _Stock before the id changes means the next Stock read fetches the
                ' record for the new id rather than the old one.
                _Stock = Nothing
                _stockno = value

                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Stock As Global.melredor.Stock.Stmaster
        Get
            ' Stock follows the same lazy rule as Bom: Nothing when there is no id, a load under
            ' __AutoLoad when the cache is empty, and otherwise an exception that asks for
            ' loadStock.
            If Not _stockno.HasValue Then Return Nothing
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
    Public ReadOnly Property stockno_NiceID As String
        Get
            ' Nothing when no stock id is set, otherwise the id as text.
            If Not stockno.HasValue Then Return Nothing
            Return stockno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Lets callers avoid the Stock getter's exception when __AutoLoad is off.
    ''' </summary>
    Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadStock()
        _Stock = Nothing
    End Sub
    ''' <summary>
    ''' Same fetch rules as loadBom, keyed by _stockno and typed as Stmaster; with reload False and
    ''' a cached record whose key matches, nothing is fetched.
    ''' </summary>
    Public Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadStock")
            End If

        End If

        If Not _stockno.HasValue Then
            _Stock = Nothing
        Else
            If Not _Stock Is Nothing Then
                If Not reload Then
                    If Not _Stock Is Nothing AndAlso _Stock.__primarykey = _stockno Then
                        Exit Sub
                    End If
                End If
            End If
            ' With cached True the record comes through LoadCached; the flag changes only which
            ' data-context method supplies the Stmaster.
            If cached Then
                _Stock = ddx.LoadCached(Of Global.melredor.Stock.Stmaster)(CType(_stockno, Integer))
            Else
                _Stock = ddx.Load(Of Global.melredor.Stock.Stmaster)(CType(_stockno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Copies the key of the given Stmaster into _stockno with CType to Integer; because _Stock is
    ''' replaced first, a key that cannot be converted throws after the cache has changed but before
    ''' the id has.
    ''' </summary>
    Public Sub setStock(ob As Global.melredor.Stock.Stmaster)


        Dim _changed As Boolean = False

        If isloadedStock() Then
            If Not Stock Is ob Then _changed = True
        Else
            _changed = True
        End If


        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing
        Else
            ' The nullable id is compared with the object key before any cast; equal values leave
            ' the change flag False.
            If _stockno.HasValue AndAlso _stockno = ob.__primarykey Then
                _changed = False
            Else
                _stockno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        ' The change is raised under the name stockno, so listeners see the id column change
        ' rather than the Stock property.
        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("stockno")
        End If

    End Sub

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property unitno As System.Nullable(Of Integer)
        Get
            Return _unitno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' A unitno of 0 is stored as no value; any other value, negative ones included, passes
            ' on unchanged to PropertyModify.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            value = PropertyModify("unitno", value)


            If Not value.HasValue Then
                If _unitno.HasValue Then _changed = True
            Else
                If Not value.Equals(_unitno) Then _changed = True
            End If
            If _changed = True Then
                ' Unit ids are checked against Stock_Unit_Price rows under the same four
                ' conditions as the other ids.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Unit_Price)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                ' _Unit is discarded so the cached price row never belongs to an earlier unitno.
                _Unit = Nothing
                _unitno = value

                PropertyHasChanged("unitno")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Unit As Global.melredor.Stock.Stock_Unit_Price
        Get
            ' With unitno set and nothing cached, Unit either loads through loadUnit or throws; if
            ' __AutoLoad is on but _ddx is missing, the result is Nothing.
            If Not _unitno.HasValue Then Return Nothing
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
    Public ReadOnly Property unitno_NiceID As String
        Get
            If Not unitno.HasValue Then Return Nothing
            Return unitno.ToString
        End Get
    End Property

    Public Function isloadedUnit() As Boolean
        If _Unit Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadUnit()
        _Unit = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the Stock_Unit_Price row for _unitno from _ddx; when _unitno has no value the cache
    ''' is simply cleared, whatever reload says.
    ''' </summary>
    Public Sub loadUnit(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        ' The context check comes first, so even clearing the cache for an empty unitno throws
        ' when _ddx is missing and __AutoLoad is off.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadUnit")
            End If

        End If

        If Not _unitno.HasValue Then
            _Unit = Nothing
        Else
            If Not _Unit Is Nothing Then
                If Not reload Then
                    If Not _Unit Is Nothing AndAlso _Unit.__primarykey = _unitno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Unit = ddx.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(CType(_unitno, Integer))
            Else
                _Unit = ddx.Load(Of Global.melredor.Stock.Stock_Unit_Price)(CType(_unitno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Example: with _unitno 3 and nothing cached, setUnit with a row whose key is 3 caches the row
    ''' and raises nothing; setUnit(Nothing) then clears both fields and raises unitno.
    ''' </summary>
    Public Sub setUnit(ob As Global.melredor.Stock.Stock_Unit_Price)


        Dim _changed As Boolean = False

        If isloadedUnit() Then
            If Not Unit Is ob Then _changed = True
        Else
            _changed = True
        End If


        _Unit = ob
        If ob Is Nothing Then
            _unitno = Nothing
        Else
            If _unitno.HasValue AndAlso _unitno = ob.__primarykey Then
                _changed = False
            Else
                _unitno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("unitno")
        End If

    End Sub

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            ' Text longer than 255 characters is clipped to its first 255, and the clip alone
            ' marks the value as changed, so a 300-character input whose first 255 characters
            ' match the stored text still raises the notification.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _changed = True
            End If

            ' Clipping runs before PropertyModify, so the hook sees at most 255 characters; its
            ' return value is stored as returned.
            value = PropertyModify("description", value)


            ' Nothing and text are compared in separate branches because Equals cannot be called
            ' on Nothing; clearing counts only if text was stored, and String.Equals is ordinal,
            ' so "abc" replacing "ABC" is a change.
            If value Is Nothing Then
                If Not _description Is Nothing Then _changed = True
            Else
                If Not value.Equals(_description) Then _changed = True
            End If
            If _changed = True Then
                _description = value

                PropertyHasChanged("description")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property mode As String
        Get
            Return _mode
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            ' mode follows the description rules: it is clipped to 255 characters, passed through
            ' PropertyModify, compared ordinally and then notified.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _changed = True
            End If

            value = PropertyModify("mode", value)


            If value Is Nothing Then
                If Not _mode Is Nothing Then _changed = True
            Else
                ' An empty string and Nothing are different values here, so replacing Nothing with
                ' "" raises a change.
                If Not value.Equals(_mode) Then _changed = True
            End If
            If _changed = True Then
                _mode = value

                PropertyHasChanged("mode")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property mode_description As String
        Get
            Return _mode_description
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            ' Stored independently of mode; nothing in this class keeps the two in step.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _changed = True
            End If

            value = PropertyModify("mode_description", value)


            If value Is Nothing Then
                If Not _mode_description Is Nothing Then _changed = True
            Else
                If Not value.Equals(_mode_description) Then _changed = True
            End If
            If _changed = True Then
                _mode_description = value

                PropertyHasChanged("mode_description")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
        Set(value As Decimal)
            Dim _changed As Boolean = False
            ' Values above the maximum for precision 12, scale 2 are pulled down to it, except
            ' while an attached _ddx is loading; with no _ddx the clamp always applies.
            If value > MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
                value = MaxValuePrecisionScale(12, 2)
            End If


            ' The matching floor raises values below MinValuePrecisionScale(12, 2) under the same
            ' loading condition, so outside loading the stored quantity stays within both bounds
            ' unless PropertyModify returns something outside them.
            If value < MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
                value = MinValuePrecisionScale(12, 2)
            End If

            value = PropertyModify("quantity", value)


            ' Decimal equality ignores trailing zeros, so 2.50 replacing 2.5 is not a change and
            ' raises nothing.
            If _quantity <> value Then _changed = True

            If _changed = True Then
                _quantity = value

                PropertyHasChanged("quantity")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property receiving_warehouseno As System.Nullable(Of Integer)
        Get
            Return _receiving_warehouseno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' A warehouse id of 0 means no receiving warehouse.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            value = PropertyModify("receiving_warehouseno", value)


            If Not value.HasValue Then
                If _receiving_warehouseno.HasValue Then _changed = True
            Else
                If Not value.Equals(_receiving_warehouseno) Then _changed = True
            End If
            If _changed = True Then
                ' Existence is verified against Stock_Warehouse rows; while _ddx._loading is True
                ' any id is accepted.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                ' Clearing _Receiving_Warehouse keeps the entity and the id from disagreeing after
                ' an edit through this setter.
                _Receiving_Warehouse = Nothing
                _receiving_warehouseno = value

                PropertyHasChanged("receiving_warehouseno")
            End If
        End Set
    End Property
    <ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Receiving_Warehouse As Global.melredor.Stock.Stock_Warehouse
        Get
            ' Same lazy-load contract as the other related entities, with Receiving_Warehouse
            ' named in the exception text.
            If Not _receiving_warehouseno.HasValue Then Return Nothing
            If _Receiving_Warehouse Is Nothing Then
                If __AutoLoad Then
                    loadReceiving_Warehouse()
                Else
                    Throw New Exception("Attempted to access Receiving_Warehouse before calling loadReceiving_Warehouse [STOCK_WAREHOUSE]")
                End If
            End If
            Return _Receiving_Warehouse
        End Get
    End Property
    Public ReadOnly Property receiving_warehouseno_NiceID As String
        Get
            If Not receiving_warehouseno.HasValue Then Return Nothing
            Return receiving_warehouseno.ToString
        End Get
    End Property

    Public Function isloadedReceiving_Warehouse() As Boolean
        If _Receiving_Warehouse Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadReceiving_Warehouse()
        _Receiving_Warehouse = Nothing
    End Sub
    ''' <summary>
    ''' The fetched warehouse replaces the cache; with reload False and a cached warehouse whose key
    ''' equals _receiving_warehouseno, no call to _ddx is made.
    ''' </summary>
    Public Sub loadReceiving_Warehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadReceiving_Warehouse")
            End If

        End If

        If Not _receiving_warehouseno.HasValue Then
            _Receiving_Warehouse = Nothing
        Else
            If Not _Receiving_Warehouse Is Nothing Then
                If Not reload Then
                    If Not _Receiving_Warehouse Is Nothing AndAlso _Receiving_Warehouse.__primarykey = _receiving_warehouseno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Receiving_Warehouse = ddx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(CType(_receiving_warehouseno, Integer))
            Else
                _Receiving_Warehouse = ddx.Load(Of Global.melredor.Stock.Stock_Warehouse)(CType(_receiving_warehouseno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Assigning a warehouse whose key differs, say 8 replacing 5, sets _receiving_warehouseno to 8
    ''' and raises receiving_warehouseno.
    ''' </summary>
    Public Sub setReceiving_Warehouse(ob As Global.melredor.Stock.Stock_Warehouse)


        Dim _changed As Boolean = False

        If isloadedReceiving_Warehouse() Then
            If Not Receiving_Warehouse Is ob Then _changed = True
        Else
            _changed = True
        End If


        _Receiving_Warehouse = ob
        If ob Is Nothing Then
            _receiving_warehouseno = Nothing
        Else
            If _receiving_warehouseno.HasValue AndAlso _receiving_warehouseno = ob.__primarykey Then
                _changed = False
            Else
                _receiving_warehouseno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("receiving_warehouseno")
        End If

    End Sub

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property branchno As System.Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' Branch ids are normalised the same way, with 0 becoming no value.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            value = PropertyModify("branchno", value)


            If Not value.HasValue Then
                If _branchno.HasValue Then _changed = True
            Else
                If Not value.Equals(_branchno) Then _changed = True
            End If
            If _changed = True Then
                ' The C_Branches lookup happens only for a changed, non-empty id.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                _Branch = Nothing
                _branchno = value

                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Branch As Global.melredor.Common.C_Branches
        Get
            ' Returns Nothing at once when no branch is set, so callers can test Branch for
            ' Nothing without triggering a load.
            If Not _branchno.HasValue Then Return Nothing
            If _Branch Is Nothing Then
                If __AutoLoad Then
                    loadBranch()
                Else
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property
    Public ReadOnly Property branchno_NiceID As String
        Get
            If Not branchno.HasValue Then Return Nothing
            Return branchno.ToString
        End Get
    End Property

    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Pass cached True to go through LoadCached; the returned C_Branches, or Nothing if the
    ''' context returns none, becomes the cache.
    ''' </summary>
    Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If

        End If

        If Not _branchno.HasValue Then
            _Branch = Nothing
        Else
            If Not _Branch Is Nothing Then
                If Not reload Then
                    If Not _Branch Is Nothing AndAlso _Branch.__primarykey = _branchno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Branch = ddx.LoadCached(Of Global.melredor.Common.C_Branches)(CType(_branchno, Integer))
            Else
                _Branch = ddx.Load(Of Global.melredor.Common.C_Branches)(CType(_branchno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Because the id comes from the object's key, setBranch can attach a branch that was never
    ''' checked by the branchno setter's existence test.
    ''' </summary>
    Public Sub setBranch(ob As Global.melredor.Common.C_Branches)


        Dim _changed As Boolean = False

        If isloadedBranch() Then
            If Not Branch Is ob Then _changed = True
        Else
            _changed = True
        End If


        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            If _branchno.HasValue AndAlso _branchno = ob.__primarykey Then
                _changed = False
            Else
                _branchno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("branchno")
        End If

    End Sub

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_complete As Boolean
        Get
            Return _is_complete
        End Get
        Set(value As Boolean)
            Dim _changed As Boolean = False


            value = PropertyModify("is_complete", value)


            ' A plain Boolean comparison: only a real flip raises is_complete.
            If _is_complete <> value Then _changed = True

            If _changed = True Then
                _is_complete = value

                PropertyHasChanged("is_complete")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property production_date As System.Nullable(Of Date)
        Get
            Return _production_date
        End Get
        Set(value As System.Nullable(Of Date))
            Dim _changed As Boolean = False


            value = PropertyModify("production_date", value)


            ' Dates are stored without normalisation or range checks; Equals compares the full
            ' date and time, so the same day with a different time counts as a change.
            If Not value.HasValue Then
                If _production_date.HasValue Then _changed = True
            Else
                If Not value.Equals(_production_date) Then _changed = True
            End If
            If _changed = True Then
                _production_date = value

                PropertyHasChanged("production_date")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property lot_reference As String
        Get
            Return _lot_reference
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            ' Clipped to 255 characters like the other text columns; nothing in this class ties
            ' this text to lotno.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _changed = True
            End If

            value = PropertyModify("lot_reference", value)


            If value Is Nothing Then
                If Not _lot_reference Is Nothing Then _changed = True
            Else
                If Not value.Equals(_lot_reference) Then _changed = True
            End If
            If _changed = True Then
                _lot_reference = value

                PropertyHasChanged("lot_reference")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property lotno As System.Nullable(Of Integer)
        Get
            Return _lotno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' A lot id of 0 is stored as no lot.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            value = PropertyModify("lotno", value)


            If Not value.HasValue Then
                If _lotno.HasValue Then _changed = True
            Else
                If Not value.Equals(_lotno) Then _changed = True
            End If
            If _changed = True Then
                ' The Stock_Lot existence check runs only for a changed id, and it is skipped
                ' while the context is loading.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Lot)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                _Lot = Nothing
                _lotno = value

                PropertyHasChanged("lotno")
            End If
        End Set
    End Property
    <ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Lot As Global.melredor.Stock.Stock_Lot
        Get
            ' Lot loads on demand under __AutoLoad; with a lot id set and neither a cached lot nor
            ' __AutoLoad, it throws.
            If Not _lotno.HasValue Then Return Nothing
            If _Lot Is Nothing Then
                If __AutoLoad Then
                    loadLot()
                Else
                    Throw New Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
                End If
            End If
            Return _Lot
        End Get
    End Property
    Public ReadOnly Property lotno_NiceID As String
        Get
            If Not lotno.HasValue Then Return Nothing
            Return lotno.ToString
        End Get
    End Property

    Public Function isloadedLot() As Boolean
        If _Lot Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadLot()
        _Lot = Nothing
    End Sub
    ''' <summary>
    ''' Throws when there is no context and no __AutoLoad; otherwise it refreshes _Lot from _lotno
    ''' under the same load rules as the other relations.
    ''' </summary>
    Public Sub loadLot(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadLot")
            End If

        End If

        If Not _lotno.HasValue Then
            _Lot = Nothing
        Else
            If Not _Lot Is Nothing Then
                If Not reload Then
                    If Not _Lot Is Nothing AndAlso _Lot.__primarykey = _lotno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Lot = ddx.LoadCached(Of Global.melredor.Stock.Stock_Lot)(CType(_lotno, Integer))
            Else
                _Lot = ddx.Load(Of Global.melredor.Stock.Stock_Lot)(CType(_lotno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Example: with _lotno empty, setLot with a lot whose key is 15 stores 15 and raises lotno;
    ''' calling it again with the same instance finds the same reference and key and raises nothing.
    ''' </summary>
    Public Sub setLot(ob As Global.melredor.Stock.Stock_Lot)


        Dim _changed As Boolean = False

        If isloadedLot() Then
            If Not Lot Is ob Then _changed = True
        Else
            _changed = True
        End If


        _Lot = ob
        If ob Is Nothing Then
            _lotno = Nothing
        Else
            If _lotno.HasValue AndAlso _lotno = ob.__primarykey Then
                _changed = False
            Else
                _lotno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("lotno")
        End If

    End Sub

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property auditno As System.Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' An audit id of 0 becomes no value.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            value = PropertyModify("auditno", value)


            If Not value.HasValue Then
                If _auditno.HasValue Then _changed = True
            Else
                If Not value.Equals(_auditno) Then _changed = True
            End If
            If _changed = True Then
                ' Audit ids are checked against C_Audit_Trail under the same conditions as the
                ' other ids.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of C_Audit_Trail)(value) Then Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                _Audit = Nothing
                _auditno = value

                PropertyHasChanged("auditno")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Audit As C_Audit_Trail
        Get
            ' Audit returns Nothing for no id; otherwise it returns the cached or newly loaded
            ' C_Audit_Trail, or throws when there is no cache and no __AutoLoad.
            If Not _auditno.HasValue Then Return Nothing
            If _Audit Is Nothing Then
                If __AutoLoad Then
                    loadAudit()
                Else
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
            Return _Audit
        End Get
    End Property
    Public ReadOnly Property auditno_NiceID As String
        Get
            If Not auditno.HasValue Then Return Nothing
            Return auditno.ToString
        End Get
    End Property

    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadAudit()
        _Audit = Nothing
    End Sub
    ''' <summary>
    ''' Loads the C_Audit_Trail row for _auditno; with reload True it fetches even when the cached
    ''' row's key already matches.
    ''' </summary>
    Public Sub loadAudit(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadAudit")
            End If

        End If

        If Not _auditno.HasValue Then
            _Audit = Nothing
        Else
            If Not _Audit Is Nothing Then
                If Not reload Then
                    If Not _Audit Is Nothing AndAlso _Audit.__primarykey = _auditno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Audit = ddx.LoadCached(Of C_Audit_Trail)(CType(_auditno, Integer))
            Else
                _Audit = ddx.Load(Of C_Audit_Trail)(CType(_auditno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Passing the same audit row twice raises auditno at most once, because the second call finds
    ''' both the same reference and the same key.
    ''' </summary>
    Public Sub setAudit(ob As C_Audit_Trail)


        Dim _changed As Boolean = False

        If isloadedAudit() Then
            If Not Audit Is ob Then _changed = True
        Else
            _changed = True
        End If


        _Audit = ob
        If ob Is Nothing Then
            _auditno = Nothing
        Else
            If _auditno.HasValue AndAlso _auditno = ob.__primarykey Then
                _changed = False
            Else
                _auditno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("auditno")
        End If

    End Sub

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property employeeno As System.Nullable(Of Integer)
        Get
            Return _employeeno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' An employee id of 0 becomes no value.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            value = PropertyModify("employeeno", value)


            If Not value.HasValue Then
                If _employeeno.HasValue Then _changed = True
            Else
                If Not value.Equals(_employeeno) Then _changed = True
            End If
            If _changed = True Then
                ' Checked against Employees; approved_byno uses the same table, so one employee
                ' row can sit behind both Employee and Approved_By.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                _Employee = Nothing
                _employeeno = value

                PropertyHasChanged("employeeno")
            End If
        End Set
    End Property
    <Newtonsoft.Json.JsonIgnore()> _
    <ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Employee As Employees
        Get
            ' Employee uses the lazy rule of the other relations and reads only its own cache,
            ' never _Approved_By.
            If Not _employeeno.HasValue Then Return Nothing
            If _Employee Is Nothing Then
                If __AutoLoad Then
                    loadEmployee()
                Else
                    Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                End If
            End If
            Return _Employee
        End Get
    End Property
    Public ReadOnly Property employeeno_NiceID As String
        Get
            If Not employeeno.HasValue Then Return Nothing
            Return employeeno.ToString
        End Get
    End Property

    Public Function isloadedEmployee() As Boolean
        If _Employee Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadEmployee()
        _Employee = Nothing
    End Sub
    ''' <summary>
    ''' Fills only _Employee; the context must be set unless __AutoLoad is on.
    ''' </summary>
    Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEmployee")
            End If

        End If

        If Not _employeeno.HasValue Then
            _Employee = Nothing
        Else
            If Not _Employee Is Nothing Then
                If Not reload Then
                    If Not _Employee Is Nothing AndAlso _Employee.__primarykey = _employeeno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Employee = ddx.LoadCached(Of Employees)(CType(_employeeno, Integer))
            Else
                _Employee = ddx.Load(Of Employees)(CType(_employeeno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' With _employeeno 20, passing a different instance whose key is also 20 starts with _changed
    ''' True because the references differ, but the key test clears it, so nothing is raised while
    ''' the new instance replaces the cache.
    ''' </summary>
    Public Sub setEmployee(ob As Employees)


        Dim _changed As Boolean = False

        If isloadedEmployee() Then
            If Not Employee Is ob Then _changed = True
        Else
            _changed = True
        End If


        _Employee = ob
        If ob Is Nothing Then
            _employeeno = Nothing
        Else
            If _employeeno.HasValue AndAlso _employeeno = ob.__primarykey Then
                _changed = False
            Else
                _employeeno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("employeeno")
        End If

    End Sub

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_approved As Boolean
        Get
            Return _is_approved
        End Get
        Set(value As Boolean)
            Dim _changed As Boolean = False


            value = PropertyModify("is_approved", value)


            ' Setting is_approved changes neither approved_byno nor approved_date; each one is set
            ' on its own.
            If _is_approved <> value Then _changed = True

            If _changed = True Then
                _is_approved = value

                PropertyHasChanged("is_approved")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property approved_byno As System.Nullable(Of Integer)
        Get
            Return _approved_byno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' An approver id of 0 is treated as no approver.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            value = PropertyModify("approved_byno", value)


            If Not value.HasValue Then
                If _approved_byno.HasValue Then _changed = True
            Else
                If Not value.Equals(_approved_byno) Then _changed = True
            End If
            If _changed = True Then
                ' When checking is on, the approver must exist in Employees.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                ' Only the approver cache is cleared; the cached Employee stays as it was.
                _Approved_By = Nothing
                _approved_byno = value

                PropertyHasChanged("approved_byno")
            End If
        End Set
    End Property
    <ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Approved_By As Employees
        Get
            If Not _approved_byno.HasValue Then Return Nothing
            ' The cache is filled only by loadApproved_By or setApproved_By; a loaded Employee
            ' with the same id is not reused.
            If _Approved_By Is Nothing Then
                If __AutoLoad Then
                    loadApproved_By()
                Else
                    Throw New Exception("Attempted to access Approved_By before calling loadApproved_By [EMPLOYEES]")
                End If
            End If
            Return _Approved_By
        End Get
    End Property
    Public ReadOnly Property approved_byno_NiceID As String
        Get
            If Not approved_byno.HasValue Then Return Nothing
            Return approved_byno.ToString
        End Get
    End Property

    Public Function isloadedApproved_By() As Boolean
        If _Approved_By Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadApproved_By()
        _Approved_By = Nothing
    End Sub
    ''' <summary>
    ''' Fetches into _Approved_By only; even when approved_byno equals employeeno the cached
    ''' Employee is not reused, so two fetches of the same Employees row can occur.
    ''' </summary>
    Public Sub loadApproved_By(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadApproved_By")
            End If

        End If

        If Not _approved_byno.HasValue Then
            _Approved_By = Nothing
        Else
            If Not _Approved_By Is Nothing Then
                If Not reload Then
                    If Not _Approved_By Is Nothing AndAlso _Approved_By.__primarykey = _approved_byno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Approved_By = ddx.LoadCached(Of Employees)(CType(_approved_byno, Integer))
            Else
                _Approved_By = ddx.Load(Of Employees)(CType(_approved_byno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Raises approved_byno, the property name, while the dictionaries and the reader use
    ''' "approved_by" for the same field.
    ''' </summary>
    Public Sub setApproved_By(ob As Employees)


        Dim _changed As Boolean = False

        If isloadedApproved_By() Then
            If Not Approved_By Is ob Then _changed = True
        Else
            _changed = True
        End If


        _Approved_By = ob
        If ob Is Nothing Then
            _approved_byno = Nothing
        Else
            If _approved_byno.HasValue AndAlso _approved_byno = ob.__primarykey Then
                _changed = False
            Else
                _approved_byno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("approved_byno")
        End If

    End Sub

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property approved_date As System.Nullable(Of Date)
        Get
            Return _approved_date
        End Get
        Set(value As System.Nullable(Of Date))
            Dim _changed As Boolean = False


            value = PropertyModify("approved_date", value)


            ' Same nullable date comparison as production_date, with no link to is_approved.
            If Not value.HasValue Then
                If _approved_date.HasValue Then _changed = True
            Else
                If Not value.Equals(_approved_date) Then _changed = True
            End If
            If _changed = True Then
                _approved_date = value

                PropertyHasChanged("approved_date")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property start_date As System.Nullable(Of Date)
        Get
            Return _start_date
        End Get
        Set(value As System.Nullable(Of Date))
            Dim _changed As Boolean = False


            value = PropertyModify("start_date", value)


            ' No ordering between start_date, production_date and approved_date is enforced here.
            If Not value.HasValue Then
                If _start_date.HasValue Then _changed = True
            Else
                If Not value.Equals(_start_date) Then _changed = True
            End If
            If _changed = True Then
                _start_date = value

                PropertyHasChanged("start_date")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property projectno As System.Nullable(Of Integer)
        Get
            Return _projectno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' A project id of 0 is stored as no project.
            If value.HasValue AndAlso (value = 0 OrElse value = Nothing) Then value = Nothing
            Dim _changed As Boolean = False


            value = PropertyModify("projectno", value)


            If Not value.HasValue Then
                If _projectno.HasValue Then _changed = True
            Else
                If Not value.Equals(_projectno) Then _changed = True
            End If
            If _changed = True Then
                ' Existence is checked against C_Projects, and the check is skipped when no
                ' context is attached.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Projects)(value) Then Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [" & "St_Bom_Production_Run" & "]", value))
                End If

                ' The cached project is dropped so Project loads again for the new id.
                _Project = Nothing
                _projectno = value

                PropertyHasChanged("projectno")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Project As Global.melredor.Common.C_Projects
        Get
            ' Project returns Nothing with no id, and otherwise loads under __AutoLoad or throws
            ' when nothing is cached.
            If Not _projectno.HasValue Then Return Nothing
            If _Project Is Nothing Then
                If __AutoLoad Then
                    loadProject()
                Else
                    Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
            Return _Project
        End Get
    End Property
    Public ReadOnly Property projectno_NiceID As String
        Get
            If Not projectno.HasValue Then Return Nothing
            Return projectno.ToString
        End Get
    End Property

    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadProject()
        _Project = Nothing
    End Sub
    ''' <summary>
    ''' Loads the C_Projects row for _projectno through Load or LoadCached, unless a cached row with
    ''' the same key exists and reload is False.
    ''' </summary>
    Public Sub loadProject(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadProject")
            End If

        End If

        If Not _projectno.HasValue Then
            _Project = Nothing
        Else
            If Not _Project Is Nothing Then
                If Not reload Then
                    If Not _Project Is Nothing AndAlso _Project.__primarykey = _projectno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Project = ddx.LoadCached(Of Global.melredor.Common.C_Projects)(CType(_projectno, Integer))
            Else
                _Project = ddx.Load(Of Global.melredor.Common.C_Projects)(CType(_projectno, Integer))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Unlike the projectno setter, setProject bypasses PropertyModify, so the object's key is
    ''' stored as is.
    ''' </summary>
    Public Sub setProject(ob As Global.melredor.Common.C_Projects)


        Dim _changed As Boolean = False

        If isloadedProject() Then
            If Not Project Is ob Then _changed = True
        Else
            _changed = True
        End If


        _Project = ob
        If ob Is Nothing Then
            _projectno = Nothing
        Else
            If _projectno.HasValue AndAlso _projectno = ob.__primarykey Then
                _changed = False
            Else
                _projectno = CType(ob.__primarykey, Integer)
                _changed = True
            End If
        End If

        If _changed AndAlso Not __setLocked Then
            PropertyHasChanged("projectno")
        End If

    End Sub

    ''' <summary>
    ''' Builds the name-to-type map handed to SanitizeDictionary. It lists each column under its
    ''' dictionary key plus each relation name, and the relation names are typed as nullable
    ''' integers just like their id columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fieldTypes = New Dictionary(Of String, Type)(21)
        fieldTypes.Add("prodrunno", GetType(Integer))
        fieldTypes.Add("bomno", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Bom", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("stockno", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Stock", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("unitno", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Unit", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("description", GetType(String))
        fieldTypes.Add("mode", GetType(String))
        fieldTypes.Add("mode_description", GetType(String))
        fieldTypes.Add("quantity", GetType(Decimal))
        fieldTypes.Add("receiving_warehouseno", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Receiving_Warehouse", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("branchno", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Branch", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("is_complete", GetType(Boolean))
        fieldTypes.Add("production_date", GetType(System.Nullable(Of Date)))
        fieldTypes.Add("lot_reference", GetType(String))
        fieldTypes.Add("lotno", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Lot", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("auditno", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Audit", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("employeeno", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Employee", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("is_approved", GetType(Boolean))
        ' Here the key is "approved_by", which matches _ToDictionary and _FromDictionary rather
        ' than the property name approved_byno.
        fieldTypes.Add("approved_by", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Approved_By", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("approved_date", GetType(System.Nullable(Of Date)))
        fieldTypes.Add("start_date", GetType(System.Nullable(Of Date)))
        fieldTypes.Add("projectno", GetType(System.Nullable(Of Integer)))
        fieldTypes.Add("Project", GetType(System.Nullable(Of Integer)))
        Return fieldTypes
    End Function

    ''' <summary>
    ''' Runs the shared SanitizeDictionary with this class's field map; _FromDictionary calls it
    ''' when sanitize is True, and being Shared it needs no instance.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)

        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Copies dictionary values straight into the backing fields. Absent keys leave their fields
    ''' unchanged, and DBNull becomes Nothing, or 0 or False for the non-nullable columns. No setter
    ''' logic runs, so there is no clipping, clamping, zero-to-no-value step, existence check or
    ''' notification, and cached related entities are not cleared.
    ''' </summary>
    Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Sanitizing replaces dict with the returned dictionary before any key is read.
        If sanitize Then dict = _SanitizeDictionary(dict)

        ' One reusable slot receives each TryGetValue result in turn.
        Dim _defvalue As Object = Nothing
        If dict.TryGetValue("prodrunno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _prodrunno = 0
            Else
                _prodrunno = CType(_defvalue, Integer)
            End If
        End If
        If dict.TryGetValue("bomno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _bomno = Nothing
            Else
                ' CType converts the boxed value; a value that cannot become an Integer throws,
                ' and the fields already read stay written.
                _bomno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("stockno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _stockno = Nothing
            Else
                _stockno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("unitno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _unitno = Nothing
            Else
                _unitno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("description", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _description = Nothing
            Else
                _description = CType(_defvalue, String)
            End If
        End If
        If dict.TryGetValue("mode", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _mode = Nothing
            Else
                _mode = CType(_defvalue, String)
            End If
        End If
        If dict.TryGetValue("mode_description", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _mode_description = Nothing
            Else
                _mode_description = CType(_defvalue, String)
            End If
        End If
        If dict.TryGetValue("quantity", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                ' A NULL quantity becomes 0, and values are not checked against the (12, 2) bounds
                ' on this path.
                _quantity = 0
            Else
                _quantity = CType(_defvalue, Decimal)
            End If
        End If
        If dict.TryGetValue("receiving_warehouseno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _receiving_warehouseno = Nothing
            Else
                _receiving_warehouseno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("branchno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _branchno = Nothing
            Else
                _branchno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("is_complete", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                ' Assigning Nothing to a Boolean stores False, so a NULL flag reads as not
                ' complete.
                _is_complete = Nothing
            Else
                _is_complete = CType(_defvalue, Boolean)
            End If
        End If
        If dict.TryGetValue("production_date", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _production_date = Nothing
            Else
                _production_date = CType(_defvalue, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("lot_reference", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _lot_reference = Nothing
            Else
                _lot_reference = CType(_defvalue, String)
            End If
        End If
        If dict.TryGetValue("lotno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _lotno = Nothing
            Else
                _lotno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("auditno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _auditno = Nothing
            Else
                _auditno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("employeeno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _employeeno = Nothing
            Else
                _employeeno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("is_approved", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _is_approved = Nothing
            Else
                _is_approved = CType(_defvalue, Boolean)
            End If
        End If
        ' The approving employee arrives under "approved_by" and is stored in _approved_byno; a
        ' key named "approved_byno" would be ignored.
        If dict.TryGetValue("approved_by", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _approved_byno = Nothing
            Else
                _approved_byno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("approved_date", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _approved_date = Nothing
            Else
                _approved_date = CType(_defvalue, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("start_date", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _start_date = Nothing
            Else
                _start_date = CType(_defvalue, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("projectno", _defvalue) Then
            If (_defvalue Is System.DBNull.Value) Then
                _projectno = Nothing
            Else
                _projectno = CType(_defvalue, System.Nullable(Of Integer))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Emits each column field under its column key, with related entities left out. A nullable
    ''' field with no value is boxed as Nothing, so feeding the result back to _FromDictionary
    ''' restores the same fields.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(21)
        dict.Add("prodrunno", _prodrunno)
        dict.Add("bomno", _bomno)
        dict.Add("stockno", _stockno)
        dict.Add("unitno", _unitno)
        dict.Add("description", _description)
        dict.Add("mode", _mode)
        dict.Add("mode_description", _mode_description)
        dict.Add("quantity", _quantity)
        dict.Add("receiving_warehouseno", _receiving_warehouseno)
        dict.Add("branchno", _branchno)
        dict.Add("is_complete", _is_complete)
        dict.Add("production_date", _production_date)
        dict.Add("lot_reference", _lot_reference)
        dict.Add("lotno", _lotno)
        dict.Add("auditno", _auditno)
        dict.Add("employeeno", _employeeno)
        dict.Add("is_approved", _is_approved)
        ' The key "approved_by" again, matching _FromDictionary and _Fields.
        dict.Add("approved_by", _approved_byno)
        dict.Add("approved_date", _approved_date)
        dict.Add("start_date", _start_date)
        dict.Add("projectno", _projectno)
        Return dict
    End Function

    ''' <summary>
    ''' Reads the current row of an open data reader, using colidx to map column names to ordinals.
    ''' Columns missing from colidx leave their fields unchanged, and like _FromDictionary it
    ''' bypasses the setters and the caches of related entities.
    ''' </summary>
    Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim _ordinal As Integer = 0
        If colidx.TryGetValue("prodrunno", _ordinal) Then
            ' IsDBNull is tested first because typed getters such as GetInt32 throw on NULL.
            If (reader.IsDBNull(_ordinal)) Then
                _prodrunno = 0
            Else
                ' The column must be readable as a 32-bit integer by the provider's reader, or
                ' GetInt32 throws.
                _prodrunno = reader.GetInt32(_ordinal)
            End If
        End If
        If colidx.TryGetValue("bomno", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _bomno = Nothing
            Else
                _bomno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("stockno", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _stockno = Nothing
            Else
                _stockno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("unitno", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _unitno = Nothing
            Else
                _unitno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("description", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _description = Nothing
            Else
                _description = reader.GetString(_ordinal)
            End If
        End If
        If colidx.TryGetValue("mode", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _mode = Nothing
            Else
                _mode = reader.GetString(_ordinal)
            End If
        End If
        If colidx.TryGetValue("mode_description", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _mode_description = Nothing
            Else
                _mode_description = reader.GetString(_ordinal)
            End If
        End If
        If colidx.TryGetValue("quantity", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _quantity = 0
            Else
                ' Values above the (12, 2) maximum are clipped with Math.Min on the way in; the
                ' floor that the quantity setter applies is not used on this path, so a large
                ' negative value is kept.
                _quantity = CType(Math.Min(reader.GetDecimal(_ordinal), MaxValuePrecisionScale(12, 2)), Decimal)
            End If
        End If
        If colidx.TryGetValue("receiving_warehouseno", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _receiving_warehouseno = Nothing
            Else
                _receiving_warehouseno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("branchno", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _branchno = Nothing
            Else
                _branchno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("is_complete", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _is_complete = Nothing
            Else
                ' A NULL flag becomes False; other values come from GetBoolean.
                _is_complete = reader.GetBoolean(_ordinal)
            End If
        End If
        If colidx.TryGetValue("production_date", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _production_date = Nothing
            Else
                ' Dates are read with GetDateTime and kept as returned, including their time part.
                _production_date = CType(reader.GetDateTime(_ordinal), System.Nullable(Of Date))
            End If
        End If
        If colidx.TryGetValue("lot_reference", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _lot_reference = Nothing
            Else
                _lot_reference = reader.GetString(_ordinal)
            End If
        End If
        If colidx.TryGetValue("lotno", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _lotno = Nothing
            Else
                _lotno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("auditno", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _auditno = Nothing
            Else
                _auditno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("employeeno", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _employeeno = Nothing
            Else
                _employeeno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("is_approved", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _is_approved = Nothing
            Else
                _is_approved = reader.GetBoolean(_ordinal)
            End If
        End If
        ' The approver column is named approved_by in the result set and lands in _approved_byno.
        If colidx.TryGetValue("approved_by", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _approved_byno = Nothing
            Else
                _approved_byno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("approved_date", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _approved_date = Nothing
            Else
                _approved_date = CType(reader.GetDateTime(_ordinal), System.Nullable(Of Date))
            End If
        End If
        If colidx.TryGetValue("start_date", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _start_date = Nothing
            Else
                _start_date = CType(reader.GetDateTime(_ordinal), System.Nullable(Of Date))
            End If
        End If
        If colidx.TryGetValue("projectno", _ordinal) Then
            If (reader.IsDBNull(_ordinal)) Then
                _projectno = Nothing
            Else
                ' Each block looks up its own ordinal, so the order of the columns in the reader
                ' does not matter.
                _projectno = CType(reader.GetInt32(_ordinal), System.Nullable(Of Integer))
            End If
        End If
    End Sub

End Class
End Namespace
