' Holds part of the Jobcard record: plain column properties and nullable integer foreign-key
' columns, each key paired with a lazily loaded linked object. Every column setter passes the
' incoming value through PropertyModify, compares it with the stored field, and only on a real
' difference stores it and calls PropertyHasChanged with the column name. Key setters also turn 0
' into Nothing, may check that the target row exists through the _ddx context, and drop the cached
' linked object so that it is fetched again. Linked objects are reached through a getter, a load
' method, an isloaded test, an unload method and a set method, which share the key field and the
' cached object field. Loading needs _ddx to be set, and __AutoLoad decides whether a missing
' context or an unloaded object is skipped silently or raises an exception.
Imports System
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.DD.Invoice
Imports melredor.DD.Jobcard_
Imports melredor.DD.Common
Imports melredor.DD.GL
Imports melredor.DD.Stock

Namespace DD.Jobcard_
Partial Public Class Jobcard
Inherits DDbase

#Region " Fields "

    ' Class: Jobcard
#End Region

#Region " Foreign Keys "

#Region " Linked Table Property: [Directbank_Bankglacc] "

''' <summary>
''' Points this record at a GL account object and keeps directbank_bankglaccno in line with that
''' object's primary key. The change notice is raised only when the stored key actually moves. If
''' the current key is 7 and ob has key 7, the object reference is still replaced but no notice is
''' raised. Passing Nothing clears both the object and the key.
''' </summary>
Public Sub setDirectbank_Bankglacc(ob As Global.melredor.GL.Glaccount)
    Dim _changed As Boolean
    If isloadedDirectbank_Bankglacc() Then
        ' Compares references rather than keys; this branch only runs when an object is already
        ' cached.
        If Me.Directbank_Bankglacc IsNot ob Then _changed = True Else _changed = False
    Else
        _changed = True
    End If
	_Directbank_Bankglacc = ob
    If ob Is Nothing Then
        _directbank_bankglaccno = Nothing
    ElseIf _directbank_bankglaccno IsNot Nothing AndAlso _directbank_bankglaccno = ob.__primarykey Then
        _changed = False
    Else
        ' Convert.ToInt32 is needed because the key field is a nullable Integer, while
        ' __primarykey is read generically from the linked object.
        _directbank_bankglaccno = Convert.ToInt32(ob.__primarykey)
        _changed = True
    End If
    ' Reports the column name, not the linked object's name, so change tracking sees this as a key
    ' column edit.
    If _changed Then
        Me.PropertyHasChanged("directbank_bankglaccno")
    End If
End Sub

#End Region

#End Region

#Region " Columns "

#Region " Linked Column Properties: [estimated_hours_labour] "

''' <summary>
''' Decimal column whose value is clamped to the range Main gives for precision 12 and scale 2
''' before any other processing.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property estimated_hours_labour() As Decimal
	Get
		Return _estimated_hours_labour
	End Get
	Set(ByVal value As Decimal)
        Dim _changed = False
        ' Clamping is skipped while the context is loading, so values read from storage are kept
        ' exactly as stored. With no context at all, clamping always applies.
        If value > Main.MaxValuePrecisionScale(12, 2) Then
            If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
        End If
        If value < Main.MinValuePrecisionScale(12, 2) Then
            If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
        End If
        ' PropertyModify runs after clamping, so whatever it returns is stored even if it lies
        ' outside the clamped range.
        value = Me.PropertyModify("estimated_hours_labour", value)


        If Not _estimated_hours_labour = value Then
            _changed = True
        End If
        If _changed Then
            _estimated_hours_labour = value
            Me.PropertyHasChanged("estimated_hours_labour")
        End If
    End Set
End Property

#End Region


#Region " Linked Column Properties: [taxsystemno] "

''' <summary>
''' Nullable key to a C_Tax_System row. A setter that really changes the value validates it, drops
''' the cached Taxsystem, and raises a change notice.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property taxsystemno () As System.Nullable(Of Integer)
	Get
		Return _taxsystemno
	End Get
    Set(value As Integer?)
        ' Treats 0 as "no link": setting 0 stores Nothing, and if the key was already empty
        ' nothing changes. A Nothing input is not affected, because the comparison is not True.
        If value = 0 Then value = Nothing
        Dim _changed = False
        ' PropertyModify sees the value after the 0-to-Nothing step and may substitute another
        ' value.
        value = Me.PropertyModify("taxsystemno", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _taxsystemno Is Nothing Then
                _changed = True
            End If
        Else
            ' Nullable Equals compares by value, so setting 5 over a stored 5 is not treated as a
            ' change.
            If Not value.Equals(_taxsystemno) Then
                _changed = True
            End If
        End If

        'Foreign Key Checking
        If _changed Then
            If Not _ddx Is Nothing Then
                ' The existence lookup runs only when the new value is non-empty, the context is
                ' not loading, and __checkForeignExists is on. A missing row throws before
                ' anything is stored, so the record keeps its old key.
                If Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Tax_System)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_TAX_SYSTEM #{0} Does Not Exist In Database [Jobcard]", value))
                End If
            End If
            'handles deleting/unloading
            _Taxsystem = Nothing
            ' Dropping the cached object before storing the new key makes the next Taxsystem read
            ' load the row for the new key instead of returning the old object.
            _taxsystemno = value
            Me.PropertyHasChanged("taxsystemno")
        End If
    End Set
End Property

#End Region

#Region " Linked Table Property: [Taxsystem] "

''' <summary>
''' Lazy accessor for the linked tax system. It is excluded from JSON and data-contract
''' serialization, so only taxsystemno travels with the record.
''' </summary>
<Browsable(True)>
<JsonIgnore()>
<IgnoreDataMember()>
Public Overridable ReadOnly Property Taxsystem() As Global.melredor.Common.C_Tax_System
	Get
        ' An empty key short-circuits to Nothing without touching the context, even when
        ' __AutoLoad is off.
        If Not _taxsystemno.HasValue Then Return Nothing
        ' With __AutoLoad on, loadTaxsystem is attempted. That call returns silently when _ddx is
        ' Nothing, so this getter can still return Nothing for a non-empty key.
        If _Taxsystem Is Nothing Then
            If __AutoLoad Then
                loadTaxsystem()
            Else
                Throw New Exception("Attempted to access Taxsystem before calling loadTaxsystem [C_TAX_SYSTEM]")
            End If
        End If
        Return _Taxsystem
    End Get
End Property

''' <summary>
''' Text form of the key for display, or Nothing when no key is set.
''' </summary>
Public ReadOnly Property taxsystemno_NiceID As String
    Get
        If Not taxsystemno.HasValue Then Return Nothing
        Return taxsystemno.ToString
    End Get
End Property

''' <summary>
''' Reports only whether an object is cached. It does not check that the object's key matches
''' taxsystemno.
''' </summary>
Public Function isloadedTaxsystem() As Boolean
    If _Taxsystem Is Nothing Then Return False
    Return True
End Function

''' <summary>
''' Forgets the cached object but keeps taxsystemno, so the next access reloads it or throws,
''' depending on __AutoLoad.
''' </summary>
Public Sub unloadTaxsystem()
    _Taxsystem = Nothing
End Sub

''' <summary>
''' reload forces a fresh fetch, and cached fetches through LoadCached instead of Load.
''' </summary>
Public Sub loadTaxsystem(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _tmp_ddx As MelreDorContext = _ddx
    If _tmp_ddx Is Nothing Then
        ' Without a context, auto-load mode gives up quietly, while explicit mode throws so that
        ' the caller learns the load never happened.
        If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadTaxsystem")
    End If
    If Not _taxsystemno.HasValue Then
        _Taxsystem = Nothing
        Exit Sub
    End If
    ' Fetches when nothing is cached, when reload is requested, or when the cached object's key
    ' differs from the key field. For example, a key of 9 with a cached object holding 4 triggers
    ' a fetch for 9.
    If _Taxsystem Is Nothing OrElse reload OrElse _Taxsystem.__primarykey <> _taxsystemno Then
        If cached Then
			_Taxsystem = _tmp_ddx.LoadCached(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
		Else
			_Taxsystem = _tmp_ddx.Load(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
		End If
    End If
End Sub

''' <summary>
''' Direct assignment of the linked object. This path does not call PropertyModify or the existence
''' check used by the taxsystemno setter.
''' </summary>
Public Sub setTaxsystem(ob As Global.melredor.Common.C_Tax_System)
    Dim _changed As Boolean
    If isloadedTaxsystem() Then
        If Me.Taxsystem IsNot ob Then _changed = True Else _changed = False
    Else
        _changed = True
    End If
	_Taxsystem = ob
    If ob Is Nothing Then
        _taxsystemno = Nothing
    ElseIf _taxsystemno IsNot Nothing AndAlso _taxsystemno = ob.__primarykey Then
        _changed = False
    Else
        _taxsystemno = Convert.ToInt32(ob.__primarykey)
        _changed = True
    End If
    If _changed Then
        Me.PropertyHasChanged("taxsystemno")
    End If
End Sub

#End Region

#Region " Linked Column Properties: [use_freehand_detail] "

''' <summary>
''' Boolean flag that raises a change notice only when the value PropertyModify returns differs from
''' the stored one.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property use_freehand_detail() As Boolean
	Get
		Return _use_freehand_detail
	End Get
	Set(ByVal value As Boolean)
        Dim _changed = False
        value = Me.PropertyModify("use_freehand_detail", value)


        If Not _use_freehand_detail = value Then
            _changed = True
        End If
        If _changed Then
            _use_freehand_detail = value
            Me.PropertyHasChanged("use_freehand_detail")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [freehand_detail_description] "

''' <summary>
''' Free text with no length limit applied here, unlike the custom_str columns.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property freehand_detail_description() As String
	Get
		Return _freehand_detail_description
	End Get
	Set(ByVal value As String)
        Dim _changed = False
        value = Me.PropertyModify("freehand_detail_description", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _freehand_detail_description Is Nothing Then
                _changed = True
            End If
        Else
            ' String.Equals is an ordinal, case-sensitive comparison, so a change in letter case
            ' alone counts as a change.
            If Not value.Equals(_freehand_detail_description) Then
                _changed = True
            End If
        End If
        If _changed Then
            _freehand_detail_description = value
            Me.PropertyHasChanged("freehand_detail_description")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [sending_warehouseno] "

''' <summary>
''' Nullable key to a Stock_Warehouse row. It follows the same 0-to-Nothing, existence-check and
''' cache-drop rules as taxsystemno.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property sending_warehouseno () As System.Nullable(Of Integer)
	Get
		Return _sending_warehouseno
	End Get
    Set(value As Integer?)
        If value = 0 Then value = Nothing
        Dim _changed = False
        value = Me.PropertyModify("sending_warehouseno", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _sending_warehouseno Is Nothing Then
                _changed = True
            End If
        Else
            If Not value.Equals(_sending_warehouseno) Then
                _changed = True
            End If
        End If

        'Foreign Key Checking
        If _changed Then
            If Not _ddx Is Nothing Then
                ' The lookup type is Stock_Warehouse; a failed check leaves sending_warehouseno
                ' and the cached warehouse untouched.
                If Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Jobcard]", value))
                End If
            End If
            'handles deleting/unloading
            _Sending_Warehouse = Nothing
            ' The cached warehouse was cleared just before this, so the next Sending_Warehouse
            ' read uses the new key.
            _sending_warehouseno = value
            Me.PropertyHasChanged("sending_warehouseno")
        End If
    End Set
End Property

#End Region

#Region " Linked Table Property: [Sending_Warehouse] "

''' <summary>
''' Lazy warehouse accessor. It returns Nothing for an empty key and, without __AutoLoad, throws if
''' loadSending_Warehouse has not been called.
''' </summary>
<Browsable(True)>
<JsonIgnore()>
<IgnoreDataMember()>
Public Overridable ReadOnly Property Sending_Warehouse() As Global.melredor.Stock.Stock_Warehouse
	Get
        If Not _sending_warehouseno.HasValue Then Return Nothing
        If _Sending_Warehouse Is Nothing Then
            If __AutoLoad Then
                loadSending_Warehouse()
            Else
                Throw New Exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
            End If
        End If
        Return _Sending_Warehouse
    End Get
End Property

Public ReadOnly Property sending_warehouseno_NiceID As String
    Get
        If Not sending_warehouseno.HasValue Then Return Nothing
        Return sending_warehouseno.ToString
    End Get
End Property

Public Function isloadedSending_Warehouse() As Boolean
    If _Sending_Warehouse Is Nothing Then Return False
    Return True
End Function

Public Sub unloadSending_Warehouse()
    _Sending_Warehouse = Nothing
End Sub

''' <summary>
''' Same fetch rules as loadTaxsystem. A key mismatch with the cached warehouse also triggers a
''' fetch.
''' </summary>
Public Sub loadSending_Warehouse(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _tmp_ddx As MelreDorContext = _ddx
    If _tmp_ddx Is Nothing Then
        If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadSending_Warehouse")
    End If
    If Not _sending_warehouseno.HasValue Then
        _Sending_Warehouse = Nothing
        Exit Sub
    End If
    If _Sending_Warehouse Is Nothing OrElse reload OrElse _Sending_Warehouse.__primarykey <> _sending_warehouseno Then
        If cached Then
			_Sending_Warehouse = _tmp_ddx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
		Else
			_Sending_Warehouse = _tmp_ddx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
		End If
    End If
End Sub

''' <summary>
''' Assigns the warehouse object directly and derives the key from it, without PropertyModify or the
''' existence check. The notice is raised only when the key differs.
''' </summary>
Public Sub setSending_Warehouse(ob As Global.melredor.Stock.Stock_Warehouse)
    Dim _changed As Boolean
    If isloadedSending_Warehouse() Then
        If Me.Sending_Warehouse IsNot ob Then _changed = True Else _changed = False
    Else
        _changed = True
    End If
	_Sending_Warehouse = ob
    If ob Is Nothing Then
        _sending_warehouseno = Nothing
    ElseIf _sending_warehouseno IsNot Nothing AndAlso _sending_warehouseno = ob.__primarykey Then
        _changed = False
    Else
        _sending_warehouseno = Convert.ToInt32(ob.__primarykey)
        _changed = True
    End If
    If _changed Then
        Me.PropertyHasChanged("sending_warehouseno")
    End If
End Sub

#End Region

#Region " Linked Column Properties: [custom_str_1] "

''' <summary>
''' Text column capped at 255 characters before PropertyModify runs.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property custom_str_1() As String
	Get
		Return _custom_str_1
	End Get
	Set(ByVal value As String)
        Dim _changed = False
        If Not value Is Nothing Then
            ' For example, a 300-character input keeps only its first 255 characters.
            If value.Length > 255 Then
                value = value.Substring(0, 255)
                ' Truncation alone forces a store and a notice, even when the shortened text
                ' equals what is already stored.
                _changed = True
            End If
        End If
        value = Me.PropertyModify("custom_str_1", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _custom_str_1 Is Nothing Then
                _changed = True
            End If
        Else
            If Not value.Equals(_custom_str_1) Then
                _changed = True
            End If
        End If
        If _changed Then
            _custom_str_1 = value
            Me.PropertyHasChanged("custom_str_1")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [custom_str_2] "

''' <summary>
''' Same 255-character cap and forced notice on truncation as custom_str_1.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property custom_str_2() As String
	Get
		Return _custom_str_2
	End Get
	Set(ByVal value As String)
        Dim _changed = False
        If Not value Is Nothing Then
            If value.Length > 255 Then
                value = value.Substring(0, 255)
                _changed = True
            End If
        End If
        value = Me.PropertyModify("custom_str_2", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _custom_str_2 Is Nothing Then
                _changed = True
            End If
        Else
            If Not value.Equals(_custom_str_2) Then
                _changed = True
            End If
        End If
        If _changed Then
            _custom_str_2 = value
            Me.PropertyHasChanged("custom_str_2")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [custom_str_3] "

''' <summary>
''' Same 255-character cap and forced notice on truncation as custom_str_1.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property custom_str_3() As String
	Get
		Return _custom_str_3
	End Get
	Set(ByVal value As String)
        Dim _changed = False
        If Not value Is Nothing Then
            If value.Length > 255 Then
                value = value.Substring(0, 255)
                _changed = True
            End If
        End If
        value = Me.PropertyModify("custom_str_3", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _custom_str_3 Is Nothing Then
                _changed = True
            End If
        Else
            If Not value.Equals(_custom_str_3) Then
                _changed = True
            End If
        End If
        If _changed Then
            _custom_str_3 = value
            Me.PropertyHasChanged("custom_str_3")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [custom_str_4] "

''' <summary>
''' Same 255-character cap and forced notice on truncation as custom_str_1.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property custom_str_4() As String
	Get
		Return _custom_str_4
	End Get
	Set(ByVal value As String)
        Dim _changed = False
        If Not value Is Nothing Then
            If value.Length > 255 Then
                value = value.Substring(0, 255)
                _changed = True
            End If
        End If
        value = Me.PropertyModify("custom_str_4", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _custom_str_4 Is Nothing Then
                _changed = True
            End If
        Else
            If Not value.Equals(_custom_str_4) Then
                _changed = True
            End If
        End If
        If _changed Then
            _custom_str_4 = value
            Me.PropertyHasChanged("custom_str_4")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [custom_bool_1] "

''' <summary>
''' Boolean custom flag; the notice fires only on an actual value change.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property custom_bool_1() As Boolean
	Get
		Return _custom_bool_1
	End Get
	Set(ByVal value As Boolean)
        Dim _changed = False
        value = Me.PropertyModify("custom_bool_1", value)


        If Not _custom_bool_1 = value Then
            _changed = True
        End If
        If _changed Then
            _custom_bool_1 = value
            Me.PropertyHasChanged("custom_bool_1")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [custom_bool_2] "

''' <summary>
''' Boolean custom flag, handled like custom_bool_1.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property custom_bool_2() As Boolean
	Get
		Return _custom_bool_2
	End Get
	Set(ByVal value As Boolean)
        Dim _changed = False
        value = Me.PropertyModify("custom_bool_2", value)


        If Not _custom_bool_2 = value Then
            _changed = True
        End If
        If _changed Then
            _custom_bool_2 = value
            Me.PropertyHasChanged("custom_bool_2")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [auditno] "

''' <summary>
''' Nullable key to a C_Audit_Trail row, with the same 0-to-Nothing, existence-check and cache-drop
''' rules as the other key columns.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property auditno () As System.Nullable(Of Integer)
	Get
		Return _auditno
	End Get
    Set(value As Integer?)
        If value = 0 Then value = Nothing
        Dim _changed = False
        value = Me.PropertyModify("auditno", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _auditno Is Nothing Then
                _changed = True
            End If
        Else
            If Not value.Equals(_auditno) Then
                _changed = True
            End If
        End If

        'Foreign Key Checking
        If _changed Then
            If Not _ddx Is Nothing Then
                ' When __checkForeignExists is off, any non-zero number is accepted without a
                ' lookup.
                If Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Audit_Trail)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Jobcard]", value))
                End If
            End If
            'handles deleting/unloading
            _Audit = Nothing
            _auditno = value
            Me.PropertyHasChanged("auditno")
        End If
    End Set
End Property

#End Region

#Region " Linked Table Property: [Audit] "

''' <summary>
''' Lazy audit-trail accessor, excluded from serialization; only auditno is serialized.
''' </summary>
<Browsable(True)>
<JsonIgnore()>
<IgnoreDataMember()>
Public Overridable ReadOnly Property Audit() As Global.melredor.Common.C_Audit_Trail
	Get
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
''' Loads the audit-trail row by auditno. It fetches when nothing is cached, on reload, or when the
''' cached key differs.
''' </summary>
Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _tmp_ddx As MelreDorContext = _ddx
    If _tmp_ddx Is Nothing Then
        If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadAudit")
    End If
    If Not _auditno.HasValue Then
        _Audit = Nothing
        Exit Sub
    End If
    If _Audit Is Nothing OrElse reload OrElse _Audit.__primarykey <> _auditno Then
        If cached Then
			_Audit = _tmp_ddx.LoadCached(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
		Else
			_Audit = _tmp_ddx.Load(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
		End If
    End If
End Sub

''' <summary>
''' Sets the audit object and syncs auditno from its primary key. Passing Nothing clears both.
''' </summary>
Public Sub setAudit(ob As Global.melredor.Common.C_Audit_Trail)
    Dim _changed As Boolean
    If isloadedAudit() Then
        If Me.Audit IsNot ob Then _changed = True Else _changed = False
    Else
        _changed = True
    End If
	_Audit = ob
    If ob Is Nothing Then
        _auditno = Nothing
    ElseIf _auditno IsNot Nothing AndAlso _auditno = ob.__primarykey Then
        _changed = False
    Else
        _auditno = Convert.ToInt32(ob.__primarykey)
        _changed = True
    End If
    If _changed Then
        Me.PropertyHasChanged("auditno")
    End If
End Sub

#End Region


#Region " Linked Column Properties: [internal_glaccno] "

''' <summary>
''' Nullable key to a Glaccount row. Zero becomes Nothing, a real change is validated against the
''' store, and the cached Internal_Glacc is dropped.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property internal_glaccno () As System.Nullable(Of Integer)
	Get
		Return _internal_glaccno
	End Get
    Set(value As Integer?)
        If value = 0 Then value = Nothing
        Dim _changed = False
        value = Me.PropertyModify("internal_glaccno", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _internal_glaccno Is Nothing Then
                _changed = True
            End If
        Else
            If Not value.Equals(_internal_glaccno) Then
                _changed = True
            End If
        End If

        'Foreign Key Checking
        If _changed Then
            If Not _ddx Is Nothing Then
                ' Validates against Glaccount, the same type used for the directbank link.
                If Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Jobcard]", value))
                End If
            End If
            'handles deleting/unloading
            _Internal_Glacc = Nothing
            _internal_glaccno = value
            Me.PropertyHasChanged("internal_glaccno")
        End If
    End Set
End Property

#End Region

#Region " Linked Table Property: [Internal_Glacc] "

''' <summary>
''' Lazy GL account accessor, governed by __AutoLoad in the same way as the other linked objects.
''' </summary>
<Browsable(True)>
<JsonIgnore()>
<IgnoreDataMember()>
Public Overridable ReadOnly Property Internal_Glacc() As Global.melredor.GL.Glaccount
	Get
        If Not _internal_glaccno.HasValue Then Return Nothing
        If _Internal_Glacc Is Nothing Then
            If __AutoLoad Then
                loadInternal_Glacc()
            Else
                Throw New Exception("Attempted to access Internal_Glacc before calling loadInternal_Glacc [GLACCOUNT]")
            End If
        End If
        Return _Internal_Glacc
    End Get
End Property

Public ReadOnly Property internal_glaccno_NiceID As String
    Get
        If Not internal_glaccno.HasValue Then Return Nothing
        Return internal_glaccno.ToString
    End Get
End Property

Public Function isloadedInternal_Glacc() As Boolean
    If _Internal_Glacc Is Nothing Then Return False
    Return True
End Function

Public Sub unloadInternal_Glacc()
    _Internal_Glacc = Nothing
End Sub

''' <summary>
''' A key mismatch between _internal_glaccno and the cached account's primary key triggers a fetch
''' even without reload.
''' </summary>
Public Sub loadInternal_Glacc(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _tmp_ddx As MelreDorContext = _ddx
    If _tmp_ddx Is Nothing Then
        If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadInternal_Glacc")
    End If
    If Not _internal_glaccno.HasValue Then
        _Internal_Glacc = Nothing
        Exit Sub
    End If
    If _Internal_Glacc Is Nothing OrElse reload OrElse _Internal_Glacc.__primarykey <> _internal_glaccno Then
        If cached Then
			_Internal_Glacc = _tmp_ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_internal_glaccno)
		Else
			_Internal_Glacc = _tmp_ddx.Load(Of Global.melredor.GL.Glaccount)(_internal_glaccno)
		End If
    End If
End Sub

''' <summary>
''' Direct object assignment. The key is derived from ob, and the notice is suppressed when the key
''' is unchanged.
''' </summary>
Public Sub setInternal_Glacc(ob As Global.melredor.GL.Glaccount)
    Dim _changed As Boolean
    If isloadedInternal_Glacc() Then
        If Me.Internal_Glacc IsNot ob Then _changed = True Else _changed = False
    Else
        _changed = True
    End If
	_Internal_Glacc = ob
    If ob Is Nothing Then
        _internal_glaccno = Nothing
    ElseIf _internal_glaccno IsNot Nothing AndAlso _internal_glaccno = ob.__primarykey Then
        _changed = False
    Else
        _internal_glaccno = Convert.ToInt32(ob.__primarykey)
        _changed = True
    End If
    If _changed Then
        Me.PropertyHasChanged("internal_glaccno")
    End If
End Sub

#End Region

#Region " Linked Column Properties: [customer_delivery_address] "

''' <summary>
''' Free text with no length cap; the notice is raised only on an ordinal difference.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property customer_delivery_address() As String
	Get
		Return _customer_delivery_address
	End Get
	Set(ByVal value As String)
        Dim _changed = False
        value = Me.PropertyModify("customer_delivery_address", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _customer_delivery_address Is Nothing Then
                _changed = True
            End If
        Else
            If Not value.Equals(_customer_delivery_address) Then
                _changed = True
            End If
        End If
        If _changed Then
            _customer_delivery_address = value
            Me.PropertyHasChanged("customer_delivery_address")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [is_deposit_paid] "

''' <summary>
''' Boolean flag; the change test runs on the value returned by PropertyModify.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property is_deposit_paid() As Boolean
	Get
		Return _is_deposit_paid
	End Get
	Set(ByVal value As Boolean)
        Dim _changed = False
        value = Me.PropertyModify("is_deposit_paid", value)


        If Not _is_deposit_paid = value Then
            _changed = True
        End If
        If _changed Then
            _is_deposit_paid = value
            Me.PropertyHasChanged("is_deposit_paid")
        End If
    End Set
End Property

#End Region

#Region " Linked Column Properties: [inv_3rdparty_financeno] "

''' <summary>
''' Nullable key to an Inv_3Rdparty_Finance row, following the same rules as the other key columns.
''' </summary>
<System.Runtime.Serialization.DataMember()>
Public Overridable Property inv_3rdparty_financeno () As System.Nullable(Of Integer)
	Get
		Return _inv_3rdparty_financeno
	End Get
    Set(value As Integer?)
        If value = 0 Then value = Nothing
        Dim _changed = False
        value = Me.PropertyModify("inv_3rdparty_financeno", value)

        'Boolean Changed Test
        If value Is Nothing Then
            If Not _inv_3rdparty_financeno Is Nothing Then
                _changed = True
            End If
        Else
            If Not value.Equals(_inv_3rdparty_financeno) Then
                _changed = True
            End If
        End If

        'Foreign Key Checking
        If _changed Then
            If Not _ddx Is Nothing Then
                ' The existence check uses the Inv_3Rdparty_Finance type. A missing row throws
                ' DatabaseNotFoundException before any field changes.
                If Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_3Rdparty_Finance)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("INV_3RDPARTY_FINANCE #{0} Does Not Exist In Database [Jobcard]", value))
                End If
            End If
            'handles deleting/unloading
            _Inv_3Rdparty_Finance = Nothing
            ' The cached finance object was cleared just above, so a later read resolves it from
            ' the new key.
            _inv_3rdparty_financeno = value
            Me.PropertyHasChanged("inv_3rdparty_financeno")
        End If
    End Set
End Property

#End Region


#End Region


End Class
End Namespace
