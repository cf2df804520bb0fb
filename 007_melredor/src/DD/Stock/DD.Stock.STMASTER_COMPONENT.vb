' Maps one row of the STMASTER_COMPONENT table to an object. Its key is stmaster_component_no, and
' it carries two nullable keys, component_stockno and componentof_stockno, each pointing at a
' Stmaster row by stockno. Each key has a link property that holds the loaded Stmaster object.
' Changing a key through its setter drops the held object, and the link's set method writes the
' key from an object, which keeps the key and the object matched. Rows come in through
' _FromDictionary or _FromSQLReader, which write the backing fields directly, and go out through
' _ToDictionary, which carries only the three key columns.
Imports System.Runtime.Serialization
Namespace DD.Stock
<Serializable()> _
<DataContract()> _
Public Class Stmaster_Component
    Inherits DDbase

#Region "Table"
    ''' <summary>
    ''' Gives the base class the table name for this row type; the attribute keeps it out of data
    ''' contract serialization.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STMASTER_COMPONENT"
        End Get
    End Property
#End Region

#Region "Primary Key"
    ''' <summary>
    ''' Generic key access for the base class goes through stmaster_component_no, so a write here
    ''' also runs PropertyModify and the change notification. The Object value is converted to
    ''' Integer implicitly, and the write fails if it cannot be converted.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return stmaster_component_no
        End Get
        Set(value As Object)
            stmaster_component_no = value
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "stmaster_component_no"
        End Get
    End Property

    ''' <summary>
    ''' Key as display text; it is never Nothing because the key is a plain Integer, so an unset key
    ''' reads as "0".
    ''' </summary>
    Public ReadOnly Property stmaster_component_no_NiceID As String
        Get
            Return stmaster_component_no.ToString
        End Get
    End Property
#End Region


#Region "Property: stmaster_component_no"

    ''' <summary>
    ''' The loaders write this backing field directly, so they skip the setter's notification.
    ''' </summary>
    Private _stmaster_component_no As Integer

    <DataMember()> _
    Public Overridable Property stmaster_component_no As Integer
        Get
            Return _stmaster_component_no
        End Get
        Set(value As Integer)
            ' The incoming value goes through PropertyModify first and only its result is
            ' compared, so the notification fires only on a real difference; setting 42 over a
            ' stored 42 raises nothing.
            Dim changed As Boolean = False
            value = PropertyModify("stmaster_component_no", value)
            If _stmaster_component_no <> value Then changed = True
            If changed Then
                _stmaster_component_no = value
                PropertyHasChanged("stmaster_component_no")
            End If
        End Set
    End Property 'stmaster_component_no


#End Region


#Region "Property: component_stockno [Stmaster.stockno]"

    ''' <summary>
    ''' Key of the Stmaster row this row names as its component; Nothing means there is no link.
    ''' </summary>
    Private _component_stockno As Integer?
    ''' <summary>
    ''' Holds the Stmaster object for that key. loadComponent_Stock or setComponent_Stock fill it,
    ''' and it is dropped whenever the key changes.
    ''' </summary>
    Private _Component_Stock As melredor.Stock.Stmaster = Nothing

    <DataMember()> _
    Public Overridable Property component_stockno As Integer?
        Get
            Return _component_stockno
        End Get
        Set(value As Integer?)
            ' Zero counts as no link, so 0 becomes Nothing. A Nothing input stays Nothing because
            ' the comparison yields Nothing, which If treats as False. Setting 0 over a stored 15
            ' therefore clears the key and raises the change.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = PropertyModify("component_stockno", value)
            If Not value.HasValue Then
                If _component_stockno.HasValue Then changed = True
            Else
                ' Nullable Equals compares the wrapped values, so 15 against a stored 15 is no
                ' change, and any value against a stored Nothing is a change.
                If Not value.Equals(_component_stockno) Then changed = True
            End If
            If changed Then
                ' The existence check runs only when there is a context, a non-null key, no load
                ' in progress and __checkForeignExists is on. A missing row throws before any
                ' field is touched, so the old key and the held object stay as they were.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    If Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stmaster_Component]", value))
                End If
                ' Dropping the held object makes the next read of Component_Stock load the row for
                ' the new key instead of returning the old one.
                _Component_Stock = Nothing
                _component_stockno = value
                PropertyHasChanged("component_stockno")
            End If
        End Set
    End Property 'component_stockno

    '''<Summary>
    '''Parent Link: [STMASTER to STMASTER_COMPONENT via stmaster_component.component_stockno -> stmaster.stockno]
    '''</Summary> 
    <IgnoreDataMember> _
    <System.ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Component_Stock As melredor.Stock.Stmaster
        Get
            ' Lazy read. No key gives Nothing; an absent object is loaded when __AutoLoad is on
            ' and is an error otherwise. With __AutoLoad on but no context, loadComponent_Stock
            ' returns quietly and this yields Nothing.
            If Not _component_stockno.HasValue Then Return Nothing
            If _Component_Stock Is Nothing Then
                If __AutoLoad Then
                    loadComponent_Stock()
                Else
                    Throw New Exception("Attempted to access Component_Stock before calling loadComponent_Stock [STMASTER]")
                End If
            End If
            Return _Component_Stock
        End Get
    End Property 'component_stockno

    ''' <summary>
    ''' Nothing when there is no link, otherwise the key as text.
    ''' </summary>
    Public ReadOnly Property component_stockno_NiceID As String
        Get
            If Not component_stockno.HasValue Then Return Nothing
            Return component_stockno.ToString
        End Get
    End Property
    '''<Summary>
    ''' returns true if Component_Stock is currently set
    '''</Summary>
    Public Function isloadedComponent_Stock() As Boolean
        If _Component_Stock Is Nothing Then Return False
        Return True
    End Function
    '''<Summary>
    ''' CLear currently linked Component_Stock object from memory
    '''</Summary>
    Public Sub unloadComponent_Stock()
        _Component_Stock = Nothing
    End Sub

    '''<Summary>
    '''Set [STMASTER Link: Component_Stock via stmaster_component.component_stockno -> stmaster.stockno] to specific STMASTER object
    '''</Summary> 
    Public Sub setComponent_Stock(ob As melredor.Stock.Stmaster)
        ' For a non-null ob, the outcome of this first test is always replaced below, because both
        ' branches there assign changed. It only decides the result when ob is Nothing.
        Dim changed As Boolean
        If isloadedComponent_Stock() Then
            If Component_Stock Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If
        ' The object and its key are stored directly, bypassing PropertyModify and the existence
        ' check in the component_stockno setter.
        _Component_Stock = ob
        If ob Is Nothing Then
            _component_stockno = Nothing
        Else
            ' The change is judged by key, not by instance. With a stored key of 15 and an ob
            ' whose key is 15, no event fires even if ob is a different object. With a stored 15
            ' and an ob key of 20, the key becomes 20 and the change is raised.
            If _component_stockno IsNot Nothing AndAlso _component_stockno = ob.__primarykey Then
                changed = False
            Else
                _component_stockno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then PropertyHasChanged("component_stockno")
    End Sub
    '''<Summary>
    ''' Used to load (or reload) the link related object into the Component_Stock property
    '''</Summary>
    Public Sub loadComponent_Stock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        ' Without a context the call does nothing when __AutoLoad is on, so the lazy getter
        ' returns Nothing instead of failing; with __AutoLoad off it throws.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad = True Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadComponent_Stock")
            End If
        End If
        ' With no key there is nothing to load, so any held object is cleared.
        If Not _component_stockno.HasValue Then
            _Component_Stock = Nothing
        Else
            ' The database is skipped when the held object already has the current key and reload
            ' is False; passing reload True fetches it again.
            If _Component_Stock IsNot Nothing Then
                If reload = False AndAlso _Component_Stock IsNot Nothing AndAlso CType(_Component_Stock, Stmaster).__primarykey = _component_stockno Then Exit Sub
            End If
            ' cached True goes through the context's LoadCached; otherwise Load is called.
            If cached = True Then
                _Component_Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_component_stockno)
            Else
                _Component_Stock = ddx.Load(Of melredor.Stock.Stmaster)(_component_stockno)
            End If
        End If
    End Sub
#End Region

#Region "Property: componentof_stockno [Stmaster.stockno]"

    ''' <summary>
    ''' A second, independent link to Stmaster, for the row this one is a component of. It follows
    ''' the same rules as component_stockno: 0 is stored as Nothing, a key change drops the held
    ''' object, and the setter may check that the row exists.
    ''' </summary>
    Private _componentof_stockno As Integer?
    Private _Componentof_Stock As melredor.Stock.Stmaster = Nothing

    <DataMember()> _
    Public Overridable Property componentof_stockno As Integer?
        Get
            Return _componentof_stockno
        End Get
        Set(value As Integer?)
            ' As with component_stockno, 0 becomes Nothing and a Nothing input passes through
            ' unchanged.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = PropertyModify("componentof_stockno", value)
            If Not value.HasValue Then
                If _componentof_stockno.HasValue Then changed = True
            Else
                If Not value.Equals(_componentof_stockno) Then changed = True
            End If
            If changed Then
                ' Same guarded existence check; when it throws, no field has been changed.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    If Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stmaster_Component]", value))
                End If
                _Componentof_Stock = Nothing
                _componentof_stockno = value
                PropertyHasChanged("componentof_stockno")
            End If
        End Set
    End Property 'componentof_stockno

    '''<Summary>
    '''Parent Link: [STMASTER to STMASTER_COMPONENT via stmaster_component.componentof_stockno -> stmaster.stockno]
    '''</Summary> 
    <IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Componentof_Stock As melredor.Stock.Stmaster
        Get
            ' Same lazy load as Component_Stock; throws when the object is absent and __AutoLoad
            ' is off.
            If Not _componentof_stockno.HasValue Then Return Nothing
            If _Componentof_Stock Is Nothing Then
                If __AutoLoad Then
                    loadComponentof_Stock()
                Else
                    Throw New Exception("Attempted to access Componentof_Stock before calling loadComponentof_Stock [STMASTER]")
                End If
            End If
            Return _Componentof_Stock
        End Get
    End Property 'componentof_stockno

    Public ReadOnly Property componentof_stockno_NiceID As String
        Get
            If Not componentof_stockno.HasValue Then Return Nothing
            Return componentof_stockno.ToString
        End Get
    End Property
    '''<Summary>
    ''' returns true if Componentof_Stock is currently set
    '''</Summary>
    Public Function isloadedComponentof_Stock() As Boolean
        If _Componentof_Stock Is Nothing Then Return False
        Return True
    End Function
    '''<Summary>
    ''' CLear currently linked Componentof_Stock object from memory
    '''</Summary>
    Public Sub unloadComponentof_Stock()
        _Componentof_Stock = Nothing
    End Sub

    '''<Summary>
    '''Set [STMASTER Link: Componentof_Stock via stmaster_component.componentof_stockno -> stmaster.stockno] to specific STMASTER object
    '''</Summary> 
    Public Sub setComponentof_Stock(ob As melredor.Stock.Stmaster)
        ' As in setComponent_Stock, for a non-null ob only the key comparison below decides
        ' whether the change is raised.
        Dim changed As Boolean
        If isloadedComponentof_Stock() Then
            If Componentof_Stock Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If
        _Componentof_Stock = ob
        If ob Is Nothing Then
            _componentof_stockno = Nothing
        Else
            If _componentof_stockno IsNot Nothing AndAlso _componentof_stockno = ob.__primarykey Then
                changed = False
            Else
                _componentof_stockno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then PropertyHasChanged("componentof_stockno")
    End Sub
    '''<Summary>
    ''' Used to load (or reload) the link related object into the Componentof_Stock property
    '''</Summary>
    Public Sub loadComponentof_Stock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        ' Same load rules as loadComponent_Stock: with no context and __AutoLoad on it returns
        ' silently, and a held object with a matching key is kept unless reload is True.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad = True Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadComponentof_Stock")
            End If
        End If
        If Not _componentof_stockno.HasValue Then
            _Componentof_Stock = Nothing
        Else
            If _Componentof_Stock IsNot Nothing Then
                If reload = False AndAlso _Componentof_Stock IsNot Nothing AndAlso CType(_Componentof_Stock, Stmaster).__primarykey = _componentof_stockno Then Exit Sub
            End If
            If cached = True Then
                _Componentof_Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_componentof_stockno)
            Else
                _Componentof_Stock = ddx.Load(Of melredor.Stock.Stmaster)(_componentof_stockno)
            End If
        End If
    End Sub
#End Region

#Region "Fields"
    ''' <summary>
    ''' Names and types handed to SanitizeDictionary. Besides the three columns, it also lists the
    ''' two link property names.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(3)
        ret.Add("stmaster_component_no", GetType(Integer))
        ret.Add("component_stockno", GetType(Integer?))
        ret.Add("Component_Stock", GetType(Integer?))
        ret.Add("componentof_stockno", GetType(Integer?))
        ret.Add("Componentof_Stock", GetType(Integer?))
        Return ret
    End Function
#End Region

#Region "FromDictionary"
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Fills the backing fields straight from the dictionary, so no PropertyModify, notification or
    ''' existence check runs, and held link objects are left in place. Absent keys leave their field
    ''' unchanged. DBNull gives Nothing, which for the Integer key means 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim v As Object = Nothing
        If dict.TryGetValue("stmaster_component_no", v) Then
            If v Is DBNull.Value Then
                _stmaster_component_no = Nothing
            Else
                _stmaster_component_no = CInt(v)
            End If
        End If
        If dict.TryGetValue("component_stockno", v) Then
            If v Is DBNull.Value Then
                _component_stockno = Nothing
            Else
                ' A stored 0 stays 0 on this path, unlike the setter, which turns 0 into Nothing.
                _component_stockno = CType(v, Integer?)
            End If
        End If
        If dict.TryGetValue("componentof_stockno", v) Then
            If v Is DBNull.Value Then
                _componentof_stockno = Nothing
            Else
                _componentof_stockno = CType(v, Integer?)
            End If
        End If
    End Sub
#End Region
#Region "ToDictionary"
    ''' <summary>
    ''' Only the three column values go out; link objects are not included, and a missing link key
    ''' is written as Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(3)
        ret.Add("stmaster_component_no", _stmaster_component_no)
        ret.Add("component_stockno", _component_stockno)
        ret.Add("componentof_stockno", _componentof_stockno)
        Return ret
    End Function
#End Region
#Region "FromSQLReader"
    ''' <summary>
    ''' colidx maps column names to reader ordinals, so only columns present in the result set are
    ''' read. GetInt32 expects an integer column, and values are stored without the setters, so a 0
    ''' read here stays 0.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("stmaster_component_no", i) Then
            If reader.IsDBNull(i) Then
                _stmaster_component_no = Nothing
            Else
                _stmaster_component_no = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("component_stockno", i) Then
            If reader.IsDBNull(i) Then
                _component_stockno = Nothing
            Else
                _component_stockno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("componentof_stockno", i) Then
            If reader.IsDBNull(i) Then
                _componentof_stockno = Nothing
            Else
                _componentof_stockno = reader.GetInt32(i)
            End If
        End If
    End Sub
#End Region

End Class 'Component

End Namespace
