' Exposes one stock record's columns as properties whose setters send every assignment through
' PropertyModify and announce real changes through PropertyHasChanged. Decimal columns are held to
' precision and scale bounds, strings are cut to their column length, and the three nullable
' integer ids treat 0 as empty. Each id has a navigation property and load, unload, isloaded and
' set methods, all sharing one cached object field. The id setter clears that field, so the next
' read fetches the row for the new id through _ddx. Reading a navigation property either loads
' lazily when __AutoLoad is set or throws until the matching load method has run.
Imports melredor.Components
Imports System.Runtime.Serialization
Imports melredor.Components.DataTypeExtensions
Imports melredor.Components.Validation
Imports Newtonsoft.Json

Namespace DD.Stock
Partial Public Class Stmaster
	Inherits DDbase

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field stock_shortage
	''' <summary>
	''' Every Decimal setter here keeps the same order: clamp to the column bounds unless loading,
	''' pass through PropertyModify, then store and notify only on a real change.
	''' </summary>
	<DataMember()> Public Overridable Property stock_shortage() As Decimal
		Get
			Return _stock_shortage
		End Get
		Set(ByVal value As Decimal)
			Dim isChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                ' _ddx Is Nothing is tested first, so OrElse never reads _loading on a missing
                ' context. A detached object is therefore always clamped, while rows read during
                ' loading keep their stored value even outside the bounds.
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            ' PropertyModify receives the already clamped value, and its return is not clamped
            ' again, so an override can store a value beyond the bounds.
            value = PropertyModify("stock_shortage", value)
			' Decimal equality ignores trailing zeros. Assigning 5 while the field holds 5.00
			' counts as no change, so nothing is stored or announced and the field keeps 5.00.
			If Not _stock_shortage = value Then
				isChanged = True
			End If
			If isChanged Then
				' The field is written before PropertyHasChanged runs, so listeners that read the
				' property during the notification see the new value.
				_stock_shortage = value
				PropertyHasChanged("stock_shortage")
			End If
		End Set
	End Property
    'Field stock_shortage
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field conditionno
	<DataMember()> Public Overridable Property conditionno() As Global.System.Nullable(Of Integer)
		Get
			Return _conditionno
		End Get
		Set(ByVal value As Global.System.Nullable(Of Integer))
            ' In VB, comparing an empty Nullable yields Nothing, which If treats as False. Nothing
            ' therefore passes through unchanged while 0 becomes Nothing; assigning 0 over 5
            ' clears the id and raises a notification.
            If value = 0 Then value = Nothing
			Dim isChanged As Boolean = False
            
            ' PropertyModify runs after the zero mapping, so it receives Nothing rather than 0 and
            ' may itself return a new id.
            value = PropertyModify("conditionno", value)
            ' Nothing over Nothing is no change. A value is compared with Equals against the
            ' current field, which is False when that field is empty, so 7 over Nothing counts as
            ' a change.
            If Not value.HasValue Then
                If _conditionno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not value.Equals(_conditionno) Then
                isChanged = True
            End If

            If isChanged Then
                ' The existence check runs only for a real change to a non-empty id, with a
                ' context attached, outside loading and with __checkForeignExists set. It throws
                ' before any field is written, so a rejected id leaves the old id and cached
                ' Condition in place.
                If _ddx IsNot Nothing _
                	AndAlso value.HasValue _
                	AndAlso (Not _ddx._loading And __checkForeignExists) _
                	AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Condition)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STOCK_CONDITION #{0} Does Not Exist In Database [Stmaster]", value))
                End If

				' The cached object is dropped before the id changes, so the next read of
				' Condition fetches the row for the new id instead of returning the old one.
				_Condition = Nothing
                _conditionno = value
                PropertyHasChanged("conditionno")
            End If
		End Set
	End Property

    <JsonIgnore()>
    <IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Condition() As Global.melredor.Stock.Stock_Condition
        Get
            ' An empty id returns Nothing without loading or throwing, even when __AutoLoad is
            ' off.
            If Not _conditionno.HasValue Then Return Nothing
            If _Condition Is Nothing Then
                ' With __AutoLoad, the first read loads through loadCondition. If no context is
                ' attached, that call returns quietly, so this getter still returns Nothing while
                ' an id is set.
                If __AutoLoad Then
                    loadCondition()
                Else
                    Throw New Exception("Attempted to access Condition before calling loadCondition [STOCK_CONDITION]")
                End If
            End If
            Return _Condition
        End Get
    End Property
    ''' <summary>
    ''' Reads through the public conditionno getter, so an overriding getter is honoured. Returns
    ''' Nothing for an empty id and otherwise the number's text, so 42 gives "42".
    ''' </summary>
    Public ReadOnly Property conditionno_NiceID() As String
        Get
            If Not conditionno.HasValue Then Return Nothing
            Return conditionno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached. It does not check that the cached object's key
    ''' still matches conditionno.
    ''' </summary>
    Public Function isloadedCondition() As Boolean
        If _Condition Is Nothing Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Leaves conditionno untouched. With __AutoLoad off, reading Condition afterwards throws until
    ''' loadCondition runs again.
    ''' </summary>
    Public Sub unloadCondition()
        _Condition = Nothing
    End Sub
    Public Sub loadCondition(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx

        ' Without a context, an __AutoLoad object returns quietly so the lazy getter can yield
        ' Nothing. An explicit call on a non-auto-load object throws instead.
        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadCondition")
        End If

        ' An empty id clears any cached object, so Condition cannot keep returning a row for an id
        ' that was removed.
        If Not _conditionno.HasValue Then
            _Condition = Nothing
            Return
        End If

        'Nullable
        If _Condition Is Nothing OrElse reload OrElse _Condition.__primarykey = _conditionno = False Then
            ' The test above reads as (key = id) = False. A fetch happens when nothing is cached,
            ' when reload is True, or when the cached key no longer matches the id; otherwise the
            ' cached object is kept and no lookup runs. cached picks LoadCached over Load.
            If cached Then
                _Condition = ddx.LoadCached(Of Global.melredor.Stock.Stock_Condition)(_conditionno)
            Else
                _Condition = ddx.Load(Of Global.melredor.Stock.Stock_Condition)(_conditionno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the relation from an object instead of an id. Both the cached object and conditionno
    ''' are written directly, bypassing PropertyModify and the existence check in the conditionno
    ''' setter.
    ''' </summary>
    Public Sub setCondition(ByVal ob As Global.melredor.Stock.Stock_Condition)
        Dim isChanged As Boolean
        ' isloadedCondition has already confirmed an object is cached, so reading Condition here
        ' just returns it and cannot trigger a load or throw. This first verdict only survives
        ' when ob is Nothing; for a real object it is replaced below.
        If isloadedCondition() Then
            If Not Condition Is ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Condition = ob

        ' Passing Nothing clears the id. The change flag then comes from the block above, so it is
        ' True whenever no object was cached, even if the id was already empty.
        If ob Is Nothing Then
            _conditionno = Nothing
        Else
            ' A real object is judged by key, not by reference. A different instance whose key
            ' equals the current id raises no notification; for example, id 3 and a freshly loaded
            ' object with key 3.
            If _conditionno.HasValue AndAlso _conditionno = ob.__primarykey Then
                isChanged = False
            Else
                ' Convert.ToInt32 turns the key into the id and throws if the key cannot be
                ' converted or does not fit in an Int32.
                _conditionno = Convert.ToInt32(ob.__primarykey)
                isChanged = True
            End If
        End If

        ' Only conditionno is announced; no separate notification is raised for Condition.
        If isChanged Then
            PropertyHasChanged("conditionno")
        End If
    End Sub

    'Field conditionno
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field onorder_reserved
	<DataMember()> Public Overridable Property onorder_reserved() As Decimal
		Get
			Return _onorder_reserved
		End Get
		Set(ByVal value As Decimal)
			Dim isChanged As Boolean = False
            ' Same precision 12, scale 2 bounds as stock_shortage, so both quantities accept
            ' exactly the same range.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("onorder_reserved", value)
			If Not _onorder_reserved = value Then
				isChanged = True
			End If
			If isChanged Then
				_onorder_reserved = value
				PropertyHasChanged("onorder_reserved")
			End If
		End Set
	End Property
    'Field onorder_reserved
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field confirmed_demand
	<DataMember()> Public Overridable Property confirmed_demand() As Decimal
		Get
			Return _confirmed_demand
		End Get
		Set(ByVal value As Decimal)
			Dim isChanged As Boolean = False
            ' Third column sharing the 12, 2 bounds. Changing the precision for one of them does
            ' not affect the others, because each setter names its own bounds.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("confirmed_demand", value)
			If Not _confirmed_demand = value Then
				isChanged = True
			End If
			If isChanged Then
				_confirmed_demand = value
				PropertyHasChanged("confirmed_demand")
			End If
		End Set
	End Property
    'Field confirmed_demand
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field web_meta_title
	<DataMember()> Public Overridable Property web_meta_title() As String
		Get
			Return _web_meta_title
		End Get
		Set(ByVal value As String)
			Dim isChanged As Boolean = False
            ' Strings longer than the 255-character column keep only their first 255 characters; a
            ' 300-character title loses characters 255 to 299 with no error.
            If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				' Truncation marks the value changed before any comparison, so a cut string is
				' stored and announced even when it equals the text already held.
				isChanged = True
			End If

            ' PropertyModify sees the truncated text, and its result is not measured again, so an
            ' override can return something longer than 255.
            value = PropertyModify("web_meta_title", value)
			' Replacing a stored string with Nothing is a change. An empty string differs from
			' Nothing and is stored as its own value.
			If value Is Nothing Then
				If Not _web_meta_title Is Nothing Then
					isChanged = True
				End If
            ElseIf Not value.Equals(_web_meta_title) Then
				isChanged = True
			End If

			If isChanged Then
				_web_meta_title = value
				PropertyHasChanged("web_meta_title")
			End If
		End Set
	End Property
    'Field web_meta_title
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field web_meta_description
	<DataMember()> Public Overridable Property web_meta_description() As String
		Get
			Return _web_meta_description
		End Get
		Set(ByVal value As String)
			Dim isChanged As Boolean = False
            ' Same 255-character cut and forced change flag as web_meta_title.
            If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				isChanged = True
			End If

            value = PropertyModify("web_meta_description", value)
			If value Is Nothing Then
				If Not _web_meta_description Is Nothing Then
					isChanged = True
				End If
            ElseIf Not value.Equals(_web_meta_description) Then
				isChanged = True
			End If

			If isChanged Then
				_web_meta_description = value
				PropertyHasChanged("web_meta_description")
			End If
		End Set
	End Property
    'Field web_meta_description
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field web_backordertype
	<DataMember()> Public Overridable Property web_backordertype() As String
		Get
			Return _web_backordertype
		End Get
		Set(ByVal value As String)
			Dim isChanged As Boolean = False
            ' The column holds three characters, so "ABCD" becomes "ABC" and any longer code loses
            ' its tail silently.
            If Not value Is Nothing AndAlso value.Length > 3 Then
				value = value.Substring(0, 3)
				isChanged = True
			End If

            value = PropertyModify("web_backordertype", value)
			If value Is Nothing Then
				If Not _web_backordertype Is Nothing Then
					isChanged = True
				End If
            ElseIf Not value.Equals(_web_backordertype) Then
				isChanged = True
			End If

			If isChanged Then
				_web_backordertype = value
				PropertyHasChanged("web_backordertype")
			End If
		End Set
	End Property
    'Field web_backordertype
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field suggested_maxlevel
	<DataMember()> Public Overridable Property suggested_maxlevel() As Decimal
		Get
			Return _suggested_maxlevel
		End Get
		Set(ByVal value As Decimal)
			Dim isChanged As Boolean = False
            ' These bounds use precision 15 with scale 7, wider than the 12, 2 stock quantities.
            If value > MaxValuePrecisionScale(15, 7) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(15, 7)
                End If
            End If
            If value < MinValuePrecisionScale(15, 7) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(15, 7)
                End If
            End If
            value = PropertyModify("suggested_maxlevel", value)
			If Not _suggested_maxlevel = value Then
				isChanged = True
			End If
			If isChanged Then
				_suggested_maxlevel = value
				PropertyHasChanged("suggested_maxlevel")
			End If
		End Set
	End Property
    'Field suggested_maxlevel
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field suggested_minlevel
	<DataMember()> Public Overridable Property suggested_minlevel() As Decimal
		Get
			Return _suggested_minlevel
		End Get
		Set(ByVal value As Decimal)
			Dim isChanged As Boolean = False
            ' Minimum and maximum levels are clamped independently. Nothing here keeps
            ' suggested_minlevel at or below suggested_maxlevel.
            If value > MaxValuePrecisionScale(15, 7) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(15, 7)
                End If
            End If
            If value < MinValuePrecisionScale(15, 7) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(15, 7)
                End If
            End If
            value = PropertyModify("suggested_minlevel", value)
			If Not _suggested_minlevel = value Then
				isChanged = True
			End If
			If isChanged Then
				_suggested_minlevel = value
				PropertyHasChanged("suggested_minlevel")
			End If
		End Set
	End Property
    'Field suggested_minlevel
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field has_commission
	<DataMember()> Public Overridable Property has_commission() As Boolean
		Get
			Return _has_commission
		End Get
		Set(ByVal value As Boolean)
			Dim isChanged As Boolean = False
      
			' Boolean columns have no bounds and no empty state. PropertyModify is the only gate,
			' and assigning the current value raises no notification.
			value = PropertyModify("has_commission", value)
			If Not _has_commission = value Then
				isChanged = True
			End If
			If isChanged Then
				_has_commission = value
				PropertyHasChanged("has_commission")
			End If
		End Set
	End Property
    'Field has_commission
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field is_discount
	<DataMember()> Public Overridable Property is_discount() As Boolean
		Get
			Return _is_discount
		End Get
		Set(ByVal value As Boolean)
			Dim isChanged As Boolean = False
      
			' Same plain Boolean path as has_commission.
			value = PropertyModify("is_discount", value)
			If Not _is_discount = value Then
				isChanged = True
			End If
			If isChanged Then
				_is_discount = value
				PropertyHasChanged("is_discount")
			End If
		End Set
	End Property
    'Field is_discount
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field sales_multiple
	<DataMember()> Public Overridable Property sales_multiple() As Integer
		Get
			Return _sales_multiple
		End Get
		Set(ByVal value As Integer)
			Dim isChanged As Boolean = False
      
			' Integer columns accept any Int32, including 0 and negatives, with no clamping. This
			' differs from the nullable ids, where 0 means empty.
			value = PropertyModify("sales_multiple", value)
			If Not _sales_multiple = value Then
				isChanged = True
			End If
			If isChanged Then
				_sales_multiple = value
				PropertyHasChanged("sales_multiple")
			End If
		End Set
	End Property
    'Field sales_multiple
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field bestbefore_days
	<DataMember()> Public Overridable Property bestbefore_days() As Integer
		Get
			Return _bestbefore_days
		End Get
		Set(ByVal value As Integer)
			Dim isChanged As Boolean = False
      
			' Same unbounded Integer path as sales_multiple, so negative day counts are stored as
			' given.
			value = PropertyModify("bestbefore_days", value)
			If Not _bestbefore_days = value Then
				isChanged = True
			End If
			If isChanged Then
				_bestbefore_days = value
				PropertyHasChanged("bestbefore_days")
			End If
		End Set
	End Property
    'Field bestbefore_days
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field sales_wholeqty_only
	<DataMember()> Public Overridable Property sales_wholeqty_only() As Boolean
		Get
			Return _sales_wholeqty_only
		End Get
		Set(ByVal value As Boolean)
			Dim isChanged As Boolean = False
      
			value = PropertyModify("sales_wholeqty_only", value)
			If Not _sales_wholeqty_only = value Then
				isChanged = True
			End If
			If isChanged Then
				_sales_wholeqty_only = value
				PropertyHasChanged("sales_wholeqty_only")
			End If
		End Set
	End Property
    'Field sales_wholeqty_only
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field currencyno
	<DataMember()> Public Overridable Property currencyno() As Global.System.Nullable(Of Integer)
		Get
			Return _currencyno
		End Get
		Set(ByVal value As Global.System.Nullable(Of Integer))
            ' Same 0-to-Nothing mapping as conditionno, so currency id 0 can never be stored.
            If value = 0 Then value = Nothing
			Dim isChanged As Boolean = False
            
            value = PropertyModify("currencyno", value)
            If Not value.HasValue Then
                If _currencyno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not value.Equals(_currencyno) Then
                isChanged = True
            End If

            If isChanged Then
                ' Checks against C_Currency under the same four conditions as the Condition check.
                ' A failure throws before _Currency or _currencyno change.
                If _ddx IsNot Nothing _
                	AndAlso value.HasValue _
                	AndAlso (Not _ddx._loading And __checkForeignExists) _
                	AndAlso Not _ddx.Exists(Of melredor.Common.C_Currency)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Stmaster]", value))
                End If

				' Cleared before the new id is stored, so Currency reloads for the new id on its
				' next read.
				_Currency = Nothing
                _currencyno = value
                PropertyHasChanged("currencyno")
            End If
		End Set
	End Property

    <JsonIgnore()>
    <IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Currency() As melredor.Common.C_Currency
        Get
            If Not _currencyno.HasValue Then Return Nothing
            If _Currency Is Nothing Then
                ' Lazy load follows the same rule as Condition: with no context, the getter
                ' returns Nothing even though currencyno is set.
                If __AutoLoad Then
                    loadCurrency()
                Else
                    Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
                End If
            End If
            Return _Currency
        End Get
    End Property
    Public ReadOnly Property currencyno_NiceID() As String
        Get
            If Not currencyno.HasValue Then Return Nothing
            Return currencyno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' True only while an object is cached, whatever currencyno currently holds.
    ''' </summary>
    Public Function isloadedCurrency() As Boolean
        If _Currency Is Nothing Then Return False

        Return True
    End Function
    Public Sub unloadCurrency()
        _Currency = Nothing
    End Sub
    ''' <summary>
    ''' Call this before reading Currency when __AutoLoad is off; reload forces a fresh lookup even
    ''' when the cached key matches.
    ''' </summary>
    Public Sub loadCurrency(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx

        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadCurrency")
        End If

        If Not _currencyno.HasValue Then
            _Currency = Nothing
            Return
        End If

        'Nullable
        If _Currency Is Nothing OrElse reload OrElse _Currency.__primarykey = _currencyno = False Then
            ' Reached when nothing is cached, reload is True, or the cached key differs from
            ' _currencyno; cached chooses LoadCached over Load.
            If cached Then
                _Currency = ddx.LoadCached(Of melredor.Common.C_Currency)(_currencyno)
            Else
                _Currency = ddx.Load(Of melredor.Common.C_Currency)(_currencyno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes _Currency and _currencyno directly, so PropertyModify and the C_Currency existence
    ''' check do not run on this path.
    ''' </summary>
    Public Sub setCurrency(ByVal ob As melredor.Common.C_Currency)
        Dim isChanged As Boolean
        If isloadedCurrency() Then
            If Not Currency Is ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Currency = ob

        If ob Is Nothing Then
            _currencyno = Nothing
        Else
            ' Compares by key, so assigning a new instance of the currency already referenced
            ' raises no notification.
            If _currencyno.HasValue AndAlso _currencyno = ob.__primarykey Then
                isChanged = False
            Else
                _currencyno = Convert.ToInt32(ob.__primarykey)
                isChanged = True
            End If
        End If

        If isChanged Then
            PropertyHasChanged("currencyno")
        End If
    End Sub

    'Field currencyno
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field default_warehouseno
	<DataMember()> Public Overridable Property default_warehouseno() As Global.System.Nullable(Of Integer)
		Get
			Return _default_warehouseno
		End Get
		Set(ByVal value As Global.System.Nullable(Of Integer))
            ' 0 is mapped to Nothing, so a warehouse id of 0 means no default warehouse.
            If value = 0 Then value = Nothing
			Dim isChanged As Boolean = False
            
            value = PropertyModify("default_warehouseno", value)
            If Not value.HasValue Then
                If _default_warehouseno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not value.Equals(_default_warehouseno) Then
                isChanged = True
            End If

            If isChanged Then
                ' Checks against Stock_Warehouse. The check is skipped while loading or when
                ' __checkForeignExists is off, so those paths can store an id with no matching
                ' row.
                If _ddx IsNot Nothing _
                	AndAlso value.HasValue _
                	AndAlso (Not _ddx._loading And __checkForeignExists) _
                	AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Stmaster]", value))
                End If

				' Dropping the cached warehouse keeps Default_Warehouse consistent with the new
				' default_warehouseno.
				_Default_Warehouse = Nothing
                _default_warehouseno = value
                PropertyHasChanged("default_warehouseno")
            End If
		End Set
	End Property

    <IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Default_Warehouse() As Global.melredor.Stock.Stock_Warehouse
        Get
            ' An empty id returns Nothing; otherwise, with __AutoLoad off, the getter throws until
            ' loadDefault_Warehouse has run.
            If Not _default_warehouseno.HasValue Then Return Nothing
            If _Default_Warehouse Is Nothing Then
                If __AutoLoad Then
                    loadDefault_Warehouse()
                Else
                    Throw New Exception("Attempted to access Default_Warehouse before calling loadDefault_Warehouse [STOCK_WAREHOUSE]")
                End If
            End If
            Return _Default_Warehouse
        End Get
    End Property
    Public ReadOnly Property default_warehouseno_NiceID() As String
        Get
            If Not default_warehouseno.HasValue Then Return Nothing
            Return default_warehouseno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Says nothing about whether the cached warehouse still matches default_warehouseno;
    ''' loadDefault_Warehouse handles that mismatch.
    ''' </summary>
    Public Function isloadedDefault_Warehouse() As Boolean
        If _Default_Warehouse Is Nothing Then Return False

        Return True
    End Function
    Public Sub unloadDefault_Warehouse()
        _Default_Warehouse = Nothing
    End Sub
    ''' <summary>
    ''' With no context and __AutoLoad set, this returns without loading, leaving Default_Warehouse
    ''' as Nothing.
    ''' </summary>
    Public Sub loadDefault_Warehouse(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx

        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadDefault_Warehouse")
        End If

        If Not _default_warehouseno.HasValue Then
            _Default_Warehouse = Nothing
            Return
        End If

        'Nullable
        If _Default_Warehouse Is Nothing OrElse reload OrElse _Default_Warehouse.__primarykey = _default_warehouseno = False Then
            ' A fetch runs only when nothing is cached, reload is True, or the cached key no
            ' longer matches the id.
            If cached Then
                _Default_Warehouse = ddx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_default_warehouseno)
            Else
                _Default_Warehouse = ddx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_default_warehouseno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns by object, bypassing PropertyModify and the existence check that the
    ''' default_warehouseno setter applies.
    ''' </summary>
    Public Sub setDefault_Warehouse(ByVal ob As Global.melredor.Stock.Stock_Warehouse)
        Dim isChanged As Boolean
        If isloadedDefault_Warehouse() Then
            If Not Default_Warehouse Is ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Default_Warehouse = ob

        If ob Is Nothing Then
            _default_warehouseno = Nothing
        Else
            ' A different instance with the key already held leaves the flag False, so no
            ' notification is raised.
            If _default_warehouseno.HasValue AndAlso _default_warehouseno = ob.__primarykey Then
                isChanged = False
            Else
                ' Throws if the warehouse key cannot be converted to an Int32, after
                ' _Default_Warehouse has already been replaced with ob.
                _default_warehouseno = Convert.ToInt32(ob.__primarykey)
                isChanged = True
            End If
        End If

        If isChanged Then
            PropertyHasChanged("default_warehouseno")
        End If
    End Sub

    'Field default_warehouseno
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field web_showprice
	<DataMember()> Public Overridable Property web_showprice() As Boolean
		Get
			Return _web_showprice
		End Get
		Set(ByVal value As Boolean)
			Dim isChanged As Boolean = False
      
			' Plain Boolean path; only PropertyModify can alter the value before the comparison.
			value = PropertyModify("web_showprice", value)
			If Not _web_showprice = value Then
				isChanged = True
			End If
			If isChanged Then
				_web_showprice = value
				PropertyHasChanged("web_showprice")
			End If
		End Set
	End Property
    'Field web_showprice
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field available_for_order
	<DataMember()> Public Overridable Property available_for_order() As Boolean
		Get
			Return _available_for_order
		End Get
		Set(ByVal value As Boolean)
			Dim isChanged As Boolean = False
      
			' Same plain Boolean path as web_showprice.
			value = PropertyModify("available_for_order", value)
			If Not _available_for_order = value Then
				isChanged = True
			End If
			If isChanged Then
				_available_for_order = value
				PropertyHasChanged("available_for_order")
			End If
		End Set
	End Property
    'Field available_for_order
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field prediction_next_month_sales
	<DataMember()> Public Overridable Property prediction_next_month_sales() As Decimal
		Get
			Return _prediction_next_month_sales
		End Get
		Set(ByVal value As Decimal)
			Dim isChanged As Boolean = False
            ' Only the magnitude is clamped, to precision 14 with scale 6. Extra decimals are not
            ' rounded here, so 1.1234567 keeps its seventh digit in memory.
            If value > MaxValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(14, 6)
                End If
            End If
            If value < MinValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(14, 6)
                End If
            End If
            value = PropertyModify("prediction_next_month_sales", value)
			If Not _prediction_next_month_sales = value Then
				isChanged = True
			End If
			If isChanged Then
				_prediction_next_month_sales = value
				PropertyHasChanged("prediction_next_month_sales")
			End If
		End Set
	End Property
    'Field prediction_next_month_sales
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field prediction_next_month_manufact
	<DataMember()> Public Overridable Property prediction_next_month_manufact() As Decimal
		Get
			Return _prediction_next_month_manufact
		End Get
		Set(ByVal value As Decimal)
			Dim isChanged As Boolean = False
            ' Shares the 14, 6 bounds with prediction_next_month_sales; each setter clamps only
            ' its own column.
            If value > MaxValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(14, 6)
                End If
            End If
            If value < MinValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(14, 6)
                End If
            End If
            value = PropertyModify("prediction_next_month_manufact", value)
			If Not _prediction_next_month_manufact = value Then
				isChanged = True
			End If
			If isChanged Then
				_prediction_next_month_manufact = value
				PropertyHasChanged("prediction_next_month_manufact")
			End If
		End Set
	End Property
    'Field prediction_next_month_manufact
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field custom_bool_1
	<DataMember()> Public Overridable Property custom_bool_1() As Boolean
		Get
			Return _custom_bool_1
		End Get
		Set(ByVal value As Boolean)
			Dim isChanged As Boolean = False
      
			' The three custom flags follow the plain Boolean path: PropertyModify, then store and
			' announce only on a real change.
			value = PropertyModify("custom_bool_1", value)
			If Not _custom_bool_1 = value Then
				isChanged = True
			End If
			If isChanged Then
				_custom_bool_1 = value
				PropertyHasChanged("custom_bool_1")
			End If
		End Set
	End Property
    'Field custom_bool_1
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field custom_bool_2
	<DataMember()> Public Overridable Property custom_bool_2() As Boolean
		Get
			Return _custom_bool_2
		End Get
		Set(ByVal value As Boolean)
			Dim isChanged As Boolean = False
      
			value = PropertyModify("custom_bool_2", value)
			If Not _custom_bool_2 = value Then
				isChanged = True
			End If
			If isChanged Then
				_custom_bool_2 = value
				PropertyHasChanged("custom_bool_2")
			End If
		End Set
	End Property
    'Field custom_bool_2
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Field custom_bool_3
	<DataMember()> Public Overridable Property custom_bool_3() As Boolean
		Get
			Return _custom_bool_3
		End Get
		Set(ByVal value As Boolean)
			Dim isChanged As Boolean = False
      
			' Like custom_bool_1 and custom_bool_2, this flag has no bounds or empty state to
			' handle.
			value = PropertyModify("custom_bool_3", value)
			If Not _custom_bool_3 = value Then
				isChanged = True
			End If
			If isChanged Then
				_custom_bool_3 = value
				PropertyHasChanged("custom_bool_3")
			End If
		End Set
	End Property
    'Field custom_bool_3
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

End Class
End Namespace
