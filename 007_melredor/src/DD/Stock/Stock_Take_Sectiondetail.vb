' Holds one STOCK_TAKE_SECTIONDETAIL row: a counted quantity linked by nullable keys to a stock
' take section and a stock take detail, with DDbase supplying change tracking, value hooks and the
' data context. Public setters pass each value through PropertyModify, ignore unchanged values and
' raise PropertyHasChanged. Foreign key setters also check that the parent row exists and drop the
' cached parent object. Parent objects are fetched lazily through the load methods or the
' navigation getters, and stay cached until the key changes or they are unloaded. The dictionary
' and reader methods fill or dump the backing fields directly, so none of the setter rules, checks
' or notifications apply to them.
Namespace DD.Stock
    ''' <summary>
    ''' OBJECT for table STOCK_TAKE_SECTIONDETAIL
    ''' </summary>
    <Serializable()>
    <Runtime.Serialization.DataContract()>
    Public Class Stock_Take_Sectiondetail
        Inherits DDbase

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __table() As String ' Table Name
            Get
                Return "STOCK_TAKE_SECTIONDETAIL"
            End Get
        End Property

#Region "1) Property definitions ------------------------------------------"
        Private _sectiondetailno As Int32 ' STOCK_TAKE_SECTIONDETAIL_ID

        ''' <summary>
        ''' The generic key accessor goes through the sectiondetailno property, so writes get
        ''' PropertyModify and change notification; CInt converts the Object, so a numeric string
        ''' "42" becomes 42 and Nothing becomes 0.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides Property __primarykey() As Object ' Property override of default '__primary_key'
            Get
                Return sectiondetailno
            End Get
            Set(value As Object)
                sectiondetailno = CInt(value)
            End Set
        End Property

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String ' Primary Key Col Name
            Get
                Return "sectiondetailno"
            End Get
        End Property

        ''' <summary>
        ''' No formatting beyond ToString is applied, so key 7 gives "7".
        ''' </summary>
        Public ReadOnly Property sectiondetailno_NiceID() As String
            Get ' Nice formatted ID number
                Return sectiondetailno.ToString()
            End Get
        End Property

        <Runtime.Serialization.DataMember()>
        Public Overridable Property sectiondetailno() As Int32 ' STOCK_TAKE_SECTIONDETAIL_ID
            Get
                Return _sectiondetailno
            End Get
            Set(value As Int32)
                Dim myset As Boolean = False
                ' PropertyModify may replace the incoming value before the comparison, so the
                ' stored key is whatever it returns, and the change event fires only when that
                ' differs from the current key.
                value = CInt(PropertyModify("sectiondetailno", value))
                If _sectiondetailno <> value Then
                    myset = True
                End If
                If myset Then
                    _sectiondetailno = value
                    PropertyHasChanged("sectiondetailno")
                End If
            End Set
        End Property

        <Runtime.Serialization.DataMember()>
        Public Overridable Property counted As Decimal
            Get
                Return _counted
            End Get
            Set(ByVal value As Decimal)
                Dim myset As Boolean = False
                ' Outside loading, values beyond what a precision 12, scale 4 column holds are
                ' clamped to the bounds from Main; while _ddx._loading is set they pass through
                ' unchanged. Clamping runs before PropertyModify, so the hook sees the clamped
                ' value.
                If value > Main.MaxValuePrecisionScale(12, 4) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = Main.MaxValuePrecisionScale(12, 4)
                If value < Main.MinValuePrecisionScale(12, 4) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = Main.MinValuePrecisionScale(12, 4)
                value = CDec(PropertyModify("counted", value))
                If _counted <> value Then
                    myset = True
                End If
                If myset Then
                    _counted = value
                    PropertyHasChanged("counted")
                End If
            End Set
        End Property
        Private _counted As Decimal

        <Runtime.Serialization.DataMember()>
        Public Overridable Property sectionno() As Integer?
            Get
                Return _sectionno
            End Get
            Set(value As Integer?)
                ' Zero means no reference: setting 0 stores Nothing and raises a change if a
                ' section was set. When value is already Nothing the comparison yields Nothing,
                ' which If treats as false.
                If value = 0 Then value = Nothing
                Dim myset As Boolean = False
                value = DirectCast(PropertyModify("sectionno", value), Integer?)
                ' Nullable values are compared by hand: Nothing against a held key counts as a
                ' change, otherwise Equals compares presence and value.
                If Not value.HasValue Then
                    If _sectionno.HasValue Then myset = True
                Else
                    If Not value.Equals(_sectionno) Then myset = True
                End If

                If myset Then
                    ' The existence query runs only with a data context, a non-null key, not
                    ' loading and __checkForeignExists on. A missing row throws before any field
                    ' changes, so the old key and cached Section stay in place.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Take_Section)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_TAKE_SECTION #{0} Does Not Exist In Database [Stock_Take_Sectiondetail]", value))
                    ' Dropping the cached parent makes the next Section access load the row for
                    ' the new key instead of returning the old section.
                    _Section = Nothing
                    _sectionno = value
                    PropertyHasChanged("sectionno")
                End If
            End Set

        End Property
        Private _sectionno As Integer?  ' [STOCK_TAKE_SECTION_ID|STOCK_TAKE_SECTION] Reference to parent Table

        Private _Section As melredor.Stock.Stock_Take_Section = Nothing ' Parent STOCK_TAKE_SECTION
        <ComponentModel.Browsable(True)>
        <Newtonsoft.Json.JsonIgnore(), Runtime.Serialization.IgnoreDataMember()>
        Public Overridable ReadOnly Property Section() As melredor.Stock.Stock_Take_Section
            Get
                ' With no key the getter returns Nothing without touching the context. Otherwise
                ' an unloaded parent is fetched when __AutoLoad is on, or an exception is raised;
                ' with AutoLoad on but no _ddx, loadSection returns silently and this still yields
                ' Nothing.
                If Not _sectionno.HasValue Then Return Nothing ' null check!
                If _Section Is Nothing Then
                    If __AutoLoad Then
                        loadSection()
                    Else
                        Throw New Exception("Attempted to access Section before calling loadSection [STOCK_TAKE_SECTION]")
                    End If
                End If
                Return _Section
            End Get
        End Property
        Public ReadOnly Property sectionno_NiceID() As String
            Get
                If Not sectionno.HasValue Then Return Nothing
                Return CInt(sectionno).ToString()
            End Get
        End Property

        Public Function isloadedSection() As Boolean ' Return True If Section is loaded
            If _Section Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadSection()
            _Section = Nothing
        End Sub

        ''' <summary>
        ''' A missing _ddx is an error only when __AutoLoad is off; with it on the call does
        ''' nothing. A cleared key clears the cache. A held object is kept unless reload is set or
        ''' its key no longer matches _sectionno; cached chooses LoadCached over Load on the
        ''' context.
        ''' </summary>
        Public Sub loadSection(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If Not __AutoLoad Then ' Ignore when AutoLoad Is off ..
                    Throw New Exception("_ddx DataContext not set - loadSection")
                Else
                    Return
                End If
            End If
            If Not _sectionno.HasValue Then
                _Section = Nothing
            Else
                If _Section Is Nothing OrElse reload OrElse DirectCast(_Section, Stock_Take_Section).__primarykey <> _sectionno Then
                    If cached Then
                        _Section = ddx.LoadCached(Of melredor.Stock.Stock_Take_Section)(_sectionno) ' Return the cached object
                    Else
                        _Section = ddx.Load(Of melredor.Stock.Stock_Take_Section)(_sectionno)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Links the object and copies its primary key straight into _sectionno, bypassing the
        ''' sectionno setter, so neither PropertyModify nor the existence check runs. Passing
        ''' Nothing clears both the object and the key.
        ''' </summary>
        Public Sub setSection(ob As melredor.Stock.Stock_Take_Section) ' this will set relationship (but not set foreign key!)
            Dim change As Boolean
            If isloadedSection() Then
                change = If(ob Is Section, False, True) ' check if new object
            Else ' not loaded 
                change = True
            End If

            _Section = ob
            If ob Is Nothing Then
                _sectionno = Nothing
            Else
                ' For a non-null object the earlier identity test is overridden and only the key
                ' decides. With key 5 held and an object with key 5 passed, no event fires even
                ' for a different instance; with an object keyed 8, _sectionno becomes 8 and the
                ' event fires.
                If _sectionno.HasValue AndAlso _sectionno = DirectCast(ob, Stock_Take_Section).__primarykey Then
                    change = False
                Else
                    _sectionno = Convert.ToInt32(DirectCast(ob, Stock_Take_Section).__primarykey)
                    change = True
                End If
            End If
            If change Then PropertyHasChanged("sectionno")
        End Sub

        <Runtime.Serialization.DataMember()>
        Public Overridable Property takedetailno() As Integer?
            Get
                Return _takedetailno
            End Get
            Set(value As Integer?)
                ' Same rules as sectionno: 0 means no reference, and a new non-null key must exist
                ' as a STOCK_TAKE_DETAIL row when checks are active, otherwise
                ' DatabaseNotFoundException leaves the old key and cached Takedetail untouched.
                If value = 0 Then value = Nothing
                Dim myset As Boolean = False
                value = DirectCast(PropertyModify("takedetailno", value), Integer?)
                If Not value.HasValue Then
                    If _takedetailno.HasValue Then myset = True
                Else
                    If Not value.Equals(_takedetailno) Then myset = True
                End If

                If myset Then
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Take_Detail)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_TAKE_DETAIL #{0} Does Not Exist In Database [Stock_Take_Sectiondetail]", value))
                    _Takedetail = Nothing
                    _takedetailno = value
                    PropertyHasChanged("takedetailno")
                End If
            End Set

        End Property
        Private _takedetailno As Integer?  ' [STOCK_TAKE_DETAIL_ID|STOCK_TAKE_DETAIL] Reference to parent Table

        Private _Takedetail As melredor.Stock.Stock_Take_Detail = Nothing ' Parent STOCK_TAKE_DETAIL
        <Newtonsoft.Json.JsonIgnore(), ComponentModel.Browsable(True)>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overridable ReadOnly Property Takedetail() As melredor.Stock.Stock_Take_Detail
            Get
                ' Lazy access works as in Section: Nothing for no key, otherwise autoload or throw
                ' when nothing is cached.
                If Not _takedetailno.HasValue Then Return Nothing ' null check!
                If _Takedetail Is Nothing Then
                    If __AutoLoad Then
                        loadTakedetail()
                    Else
                        Throw New Exception("Attempted to access Takedetail before calling loadTakedetail [STOCK_TAKE_DETAIL]")
                    End If
                End If
                Return _Takedetail
            End Get
        End Property
        Public ReadOnly Property takedetailno_NiceID() As String
            Get
                If Not takedetailno.HasValue Then Return Nothing
                Return CInt(takedetailno).ToString()
            End Get
        End Property

        Public Function isloadedTakedetail() As Boolean ' Return True If Takedetail is loaded
            If _Takedetail Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadTakedetail()
            _Takedetail = Nothing
        End Sub

        ''' <summary>
        ''' Throws without _ddx only when __AutoLoad is off. Reloads when nothing is held, reload is
        ''' set or the held key differs from _takedetailno; cached selects LoadCached.
        ''' </summary>
        Public Sub loadTakedetail(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If Not __AutoLoad Then ' Ignore when AutoLoad Is off ..
                    Throw New Exception("_ddx DataContext not set - loadTakedetail")
                Else
                    Return
                End If
            End If
            If Not _takedetailno.HasValue Then
                _Takedetail = Nothing
            Else
                If _Takedetail Is Nothing OrElse reload OrElse DirectCast(_Takedetail, Stock_Take_Detail).__primarykey <> _takedetailno Then
                    If cached Then
                        _Takedetail = ddx.LoadCached(Of melredor.Stock.Stock_Take_Detail)(_takedetailno) ' Return the cached object
                    Else
                        _Takedetail = ddx.Load(Of melredor.Stock.Stock_Take_Detail)(_takedetailno)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Works like setSection: assigns the object and its key without the setter hooks, and for
        ''' a non-null object raises the change only when the key actually differs.
        ''' </summary>
        Public Sub setTakedetail(ob As melredor.Stock.Stock_Take_Detail) ' this will set relationship (but not set foreign key!)
            Dim change As Boolean
            If isloadedTakedetail() Then
                change = If(ob Is Takedetail, False, True) ' check if new object
            Else ' not loaded 
                change = True
            End If

            _Takedetail = ob
            If ob Is Nothing Then
                _takedetailno = Nothing
            Else
                If _takedetailno.HasValue AndAlso _takedetailno = DirectCast(ob, Stock_Take_Detail).__primarykey Then
                    change = False
                Else
                    _takedetailno = Convert.ToInt32(DirectCast(ob, Stock_Take_Detail).__primarykey)
                    change = True
                End If
            End If
            If change Then PropertyHasChanged("takedetailno")
        End Sub
#End Region

        ''' <summary>
        ''' Maps property names to .NET types for DDbase.SanitizeDictionary. The navigation names
        ''' Section and Takedetail are listed with the same nullable integer type as their key
        ''' columns.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type) ' Property : Field Type ' .. Returns NETtype 
            Return New Dictionary(Of String, Type)(4) From {
                         {"sectiondetailno", GetType(Int32)},
                         {"counted", GetType(Decimal)},
                         {"sectionno", GetType(System.Nullable(Of Integer))}, ' FK -> STOCK_TAKE_SECTION
                         {"Section", GetType(System.Nullable(Of Integer))},
                         {"takedetailno", GetType(System.Nullable(Of Integer))}, ' FK -> STOCK_TAKE_DETAIL
                         {"Takedetail", GetType(System.Nullable(Of Integer))}
            }
        End Function

        ''' <summary>
        ''' Shadows hides the base member, so this class's field map is used only when the call goes
        ''' through this type; it simply forwards to DDbase.SanitizeDictionary.
        ''' </summary>
        Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)

            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Keys absent from dict leave their fields untouched. DBNull sets the primary key and
        ''' counted to 0 and the foreign keys to Nothing. Fields are written directly, so there is
        ''' no clamping, PropertyModify, existence check or change event, and cached parent objects
        ''' are not cleared even when a key changes.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)

            Dim value As Object = Nothing
            If dict.TryGetValue("sectiondetailno", value) Then
                If value Is System.DBNull.Value Then _sectiondetailno = Nothing Else _sectiondetailno = CInt(value)
            End If

            If dict.TryGetValue("counted", value) Then
                If value Is System.DBNull.Value Then _counted = Nothing Else _counted = CDec(value)
            End If

            If dict.TryGetValue("sectionno", value) Then
                ' [NULLABLE REFERENCE FK Int32?] // TYPE: System.Nullable(Of Integer)  // DBTYPE: Int32 
                If value Is System.DBNull.Value Then
                    _sectionno = Nothing
                Else
                    ' DirectCast needs a boxed Integer or Nothing here; a boxed value of another
                    ' numeric type throws InvalidCastException.
                    _sectionno = DirectCast(value, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("takedetailno", value) Then
                ' [NULLABLE REFERENCE FK Int32?] // TYPE: System.Nullable(Of Integer)  // DBTYPE: Int32 
                If value Is System.DBNull.Value Then
                    _takedetailno = Nothing
                Else
                    _takedetailno = DirectCast(value, System.Nullable(Of Integer))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the raw backing fields under the same keys _FromDictionary reads, so the two
        ''' round-trip; a missing foreign key is stored as Nothing, not DBNull.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

            Dim dict = New Dictionary(Of String, Object)(4) From {
                    {"sectiondetailno", _sectiondetailno},
                    {"counted", _counted},
                    {"sectionno", _sectionno},
                    {"takedetailno", _takedetailno}
                    }

            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals; columns it lacks are skipped and their
        ''' fields keep their current values.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

            Dim index As Integer = 0
            If colidx.TryGetValue("sectiondetailno", index) Then If reader.IsDBNull(index) Then _sectiondetailno = Nothing Else _sectiondetailno = reader.GetInt32(index) ' (STOCK_TAKE_SECTIONDETAIL_ID) [Int32] 
            ' Only the upper bound from Main is applied on read; a value below the minimum is
            ' stored as read.
            If colidx.TryGetValue("counted", index) Then If reader.IsDBNull(index) Then _counted = Nothing Else _counted = CType(Math.Min(reader.GetDecimal(index), Main.MaxValuePrecisionScale(12, 4)), Decimal) ' [Decimal] 
            If colidx.TryGetValue("sectionno", index) Then If reader.IsDBNull(index) Then _sectionno = Nothing Else _sectionno = reader.GetInt32(index) ' [FK Int32] (STOCK_TAKE_SECTION_ID)
            If colidx.TryGetValue("takedetailno", index) Then If reader.IsDBNull(index) Then _takedetailno = Nothing Else _takedetailno = reader.GetInt32(index) ' [FK Int32] (STOCK_TAKE_DETAIL_ID)

        End Sub

    End Class
End Namespace
