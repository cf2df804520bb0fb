' Maps one CR_RECON database row to an object with an integer key, optional links to a supplier
' record and an audit-trail record, two decimal amounts, a paid flag and five nullable dates.
' Every public setter sends the incoming value through the base class's PropertyModify, stores it
' only if it differs from the current field, and then calls PropertyHasChanged. The two link keys
' also check that the target row exists and drop any related object already held. The related
' objects are fetched lazily through the load methods or by the getters when __AutoLoad is on. The
' dictionary and data-reader loaders write the backing fields directly, so they skip all of that
' setter logic.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Supplier

<Serializable()> <DataContract()>
Public Class Cr_Recon : Inherits DDbase
#Region "CR_RECON Fields"

    ''' <summary>
    ''' Primary key value; __primarykey reads and writes it through the cr_reconno property, so key
    ''' changes made through the base class still get PropertyModify and change notification.
    ''' </summary>
    Dim _cr_reconno As Integer

    ''' <summary>
    ''' Foreign key to the supplier row; Nothing means no supplier, and the setter turns 0 into
    ''' Nothing.
    ''' </summary>
    Dim _supplierno as Integer?
    ''' <summary>
    ''' Supplier object held for _supplierno; the supplierno setter clears it so the next access
    ''' fetches the row for the new key.
    ''' </summary>
    Dim _Supplier As melredor.Supplier.Crmaster = Nothing


    ''' <summary>
    ''' Kept within MaxValuePrecisionScale(12,2) and MinValuePrecisionScale(12,2) by the setter,
    ''' except while the context is loading.
    ''' </summary>
    Dim _amount_payable As Decimal

    Dim _statement_date as DateTime?

    Dim _statement_date_print as DateTime?

    Dim _statement_balance As Decimal

    Dim _is_paid As Boolean

    ''' <summary>
    ''' Foreign key to the audit-trail row, handled exactly like _supplierno, including mapping 0 to
    ''' Nothing.
    ''' </summary>
    Dim _auditno as Integer?
    ''' <summary>
    ''' Audit-trail object held for _auditno; it is cleared whenever auditno changes through its
    ''' setter.
    ''' </summary>
    Dim _Audit As melredor.Common.C_Audit_Trail = Nothing


    Dim _payment_date as DateTime?

    Dim _date_created as DateTime?

    Dim _target_payment_date as DateTime?

#End Region

#Region "Reflection"
    
    <IgnoreDataMember> Public Overrides ReadOnly Property __table As String
        Get
            Return "CR_RECON"
        End Get
    End Property

    ''' <summary>
    ''' The setter converts with CInt, so the object must convert to Integer, and the value then
    ''' passes through the cr_reconno setter.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey As Object
        Get
            Return cr_reconno
        End Get
        Set(value As Object)
            cr_reconno=CInt(value)
        End Set
    End Property

    <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "cr_reconno"
        End Get
    End Property

    Public ReadOnly Property cr_reconno_NiceID As String
        Get
            Return cr_reconno.ToString()
        End Get
    End Property
    

#End Region


#Region "CR_RECON Properties"
    
    <DataMember> Public Overridable Property cr_reconno As Integer
        Get
            Return _cr_reconno
        End Get
        Set(value As Integer)
            dim changed as Boolean = False

            ' PropertyModify may hand back a different value, so the result is cast and used in
            ' place of the caller's value.
            Dim new_value As Object = PropertyModify("cr_reconno",value)

            value = CInt(new_value)

            ' Notification happens only on a real change; assigning the current key again raises
            ' nothing.
            If Me._cr_reconno <> value Then
                changed=True
            End If

            If changed Then
                Me._cr_reconno = value
                PropertyHasChanged("cr_reconno")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property supplierno As Integer?
        Get
            Return _supplierno
        End Get
        Set(value As Integer?)
            ' Zero and Nothing mean the same thing here. With a stored 5, assigning 0 stores
            ' Nothing and notifies. With Nothing already stored, assigning 0 changes nothing.
            If value = 0 Then value = Nothing
            dim changed as Boolean = False

            Dim new_value As Object = PropertyModify("supplierno",value)

            value = CType(new_value,Integer?)

            ' Nothing against a stored value counts as a change. A value that does not equal the
            ' stored field counts as a change, including when the field is Nothing. Nothing
            ' against Nothing does not.
            If NOT value.HasValue AndAlso Me._supplierno.HasValue Then
                    changed=True
            ElseIf value.HasValue AndAlso (NOT value.Equals(Me._supplierno)) Then
                changed=True
            End If

            If changed Then
                ' The existence check runs only with a context present, a non-null key, the
                ' context not loading and __checkForeignExists set. Because it throws before any
                ' field is written, a missing supplier leaves both the old key and the held object
                ' unchanged.
                If Not _ddx is nothing andalso value.HasValue AndAlso ((NOT _ddx._loading) And __checkForeignExists) then
                    If not _ddx.Exists(Of melredor.Supplier.Crmaster)(value) Then
                        Throw New DatabaseNotFoundException(string.Format("CRMASTER #{0} Does Not Exist In Database [Cr_Recon]",value))
                    End If
                End If
                ' Dropping the held object here keeps Supplier from returning the row that
                ' belonged to the previous key.
                Me._Supplier=Nothing
                Me._supplierno = value
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null key yields Nothing. If nothing is held, the getter loads when __AutoLoad is on and
    ''' otherwise throws. With __AutoLoad on and no context, loadSupplier returns silently, so this
    ''' can still return Nothing for a set key.
    ''' </summary>
    <Browsable(True)> <JsonIgnore()> <IgnoreDataMember> Public Overridable ReadOnly Property Supplier As melredor.Supplier.Crmaster
        Get
            If NOT _supplierno.HasValue Then Return Nothing
            If _Supplier is nothing Then
                If __AutoLoad then
                    loadSupplier()
                Else
                    Throw New System.Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                End If
            End If

            Return _Supplier
        End Get
    End Property
    Public ReadOnly Property supplierno_NiceID As String
        Get
            If not supplierno.HasValue Then Return Nothing

            Dim foreign_id = supplierno
            Return foreign_id.ToString()
        End Get
    End Property
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadSupplier()
        Me._Supplier=Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch, and cached chooses LoadCached over Load. Without a context, the
    ''' method returns quietly under __AutoLoad and throws otherwise.
    ''' </summary>
    Public Sub loadSupplier(Optional ByVal reload As Boolean = False, optional byval cached as boolean = false)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set - loadSupplier")
            End If
        End If
        ' A null key clears any held supplier instead of fetching.
        If NOT _supplierno.HasValue Then
            _Supplier = Nothing
            Exit Sub
        End If
        ' Fetching is skipped only when an object is held, reload is False and that object's key
        ' equals _supplierno. For example, a held key 7 with _supplierno 7 does nothing, while
        ' _supplierno 9 causes a fetch.
        If Not (
                    (_Supplier IsNot Nothing AndAlso Not reload) AndAlso _Supplier IsNot Nothing AndAlso _
                        _Supplier.__primarykey = _supplierno
                    ) Then
            if cached then
                 _Supplier = ddx.LoadCached(Of melredor.Supplier.Crmaster)(_supplierno)
            else
                 _Supplier = ddx.Load(Of melredor.Supplier.Crmaster)(_supplierno)
            end if
        End If
    End Sub
    ''' <summary>
    ''' Attaches a supplier object and copies its key into _supplierno directly. This bypasses the
    ''' supplierno setter, so there is no PropertyModify call, no zero mapping and no existence
    ''' check.
    ''' </summary>
    Public Sub setSupplier(ob As melredor.Supplier.Crmaster)
        Dim changed As Boolean
        ' First guess at a change: true if nothing was held or a different instance was held. The
        ' key comparison below can overrule it.
        If isloadedSupplier Then
            ' isloadedSupplier is True here, so the Supplier getter returns the held object
            ' without loading.
            If Not (Me.Supplier Is ob) Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If

        Me._Supplier = ob

        ' Passing Nothing clears the key. Whether it notifies depends only on the first guess, so
        ' a call when nothing was held notifies even if the key was already Nothing.
        If ob Is Nothing Then
            Me._supplierno = Nothing
        ElseIf Me._supplierno.HasValue AndAlso (Me._supplierno = ob.__primarykey) Then
            changed = False
        Else
            ' Otherwise the key is taken from the object and a change is always reported.
            Me._supplierno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If

        If changed Then PropertyHasChanged("supplierno")
    End Sub

    <DataMember> Public Overridable Property amount_payable As Decimal
        Get
            Return _amount_payable
        End Get
        Set(value As Decimal)
            dim changed as Boolean = False
            ' Values outside the bounds are pulled to the nearer bound unless the context is
            ' loading. In that case the raw value is kept and still goes to PropertyModify.
            if value > MaxValuePrecisionScale(12,2) Then
                if (_ddx Is Nothing) OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12,2)
                End If
            End If
            if value < MinValuePrecisionScale(12,2) Then
                if (_ddx Is Nothing) OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12,2)
                End If
            End If
            Dim new_value As Object = PropertyModify("amount_payable",value)

            ' Clamping happens before PropertyModify, so a value returned by PropertyModify is
            ' stored as returned.
            value = CDec(new_value)

            If Me._amount_payable <> value Then
                changed=True
            End If

            If changed Then
                Me._amount_payable = value
                PropertyHasChanged("amount_payable")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property statement_date As DateTime?
        Get
            Return _statement_date
        End Get
        Set(value As DateTime?)
            
            ' Dates have no range handling, and change detection follows the same Nothing/Equals
            ' rules as the key setters.
            dim changed as Boolean = False

            Dim new_value As Object = PropertyModify("statement_date",value)

            value = CType(new_value,DateTime?)

            If NOT value.HasValue AndAlso Me._statement_date.HasValue Then
                    changed=True
            ElseIf value.HasValue AndAlso (NOT value.Equals(Me._statement_date)) Then
                changed=True
            End If

            If changed Then
                Me._statement_date = value
                PropertyHasChanged("statement_date")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property statement_date_print As DateTime?
        Get
            Return _statement_date_print
        End Get
        Set(value As DateTime?)
            
            dim changed as Boolean = False

            Dim new_value As Object = PropertyModify("statement_date_print",value)

            value = CType(new_value,DateTime?)

            If NOT value.HasValue AndAlso Me._statement_date_print.HasValue Then
                    changed=True
            ElseIf value.HasValue AndAlso (NOT value.Equals(Me._statement_date_print)) Then
                changed=True
            End If

            If changed Then
                Me._statement_date_print = value
                PropertyHasChanged("statement_date_print")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property statement_balance As Decimal
        Get
            Return _statement_balance
        End Get
        Set(value As Decimal)
            dim changed as Boolean = False
            ' Same clamping rule as amount_payable: bounds apply outside loading only.
            if value > MaxValuePrecisionScale(12,2) Then
                if (_ddx Is Nothing) OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12,2)
                End If
            End If
            if value < MinValuePrecisionScale(12,2) Then
                if (_ddx Is Nothing) OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12,2)
                End If
            End If
            Dim new_value As Object = PropertyModify("statement_balance",value)

            value = CDec(new_value)

            If Me._statement_balance <> value Then
                changed=True
            End If

            If changed Then
                Me._statement_balance = value
                PropertyHasChanged("statement_balance")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property is_paid As Boolean
        Get
            Return _is_paid
        End Get
        Set(value As Boolean)
            dim changed as Boolean = False

            Dim new_value As Object = PropertyModify("is_paid",value)

            value = CBool(new_value)

            If Me._is_paid <> value Then
                changed=True
            End If

            If changed Then
                Me._is_paid = value
                PropertyHasChanged("is_paid")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirrors supplierno but checks existence against C_Audit_Trail.
    ''' </summary>
    <DataMember> Public Overridable Property auditno As Integer?
        Get
            Return _auditno
        End Get
        Set(value As Integer?)
            If value = 0 Then value = Nothing
            dim changed as Boolean = False

            Dim new_value As Object = PropertyModify("auditno",value)

            value = CType(new_value,Integer?)

            If NOT value.HasValue AndAlso Me._auditno.HasValue Then
                    changed=True
            ElseIf value.HasValue AndAlso (NOT value.Equals(Me._auditno)) Then
                changed=True
            End If

            If changed Then
                ' Same guard as the supplier check; a failed check throws before the key or held
                ' object changes.
                If Not _ddx is nothing andalso value.HasValue AndAlso ((NOT _ddx._loading) And __checkForeignExists) then
                    If not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then
                        Throw New DatabaseNotFoundException(string.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Cr_Recon]",value))
                    End If
                End If
                Me._Audit=Nothing
                Me._auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same lazy-load behaviour as Supplier: Nothing for a null key, auto-load when allowed, and an
    ''' exception otherwise.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember> <Browsable(True)> Public Overridable ReadOnly Property Audit As melredor.Common.C_Audit_Trail
        Get
            If NOT _auditno.HasValue Then Return Nothing
            If _Audit is nothing Then
                If __AutoLoad then
                    loadAudit()
                Else
                    Throw New System.Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If

            Return _Audit
        End Get
    End Property
    Public ReadOnly Property auditno_NiceID As String
        Get
            If not auditno.HasValue Then Return Nothing

            Dim foreign_id = auditno
            Return foreign_id.ToString()
        End Get
    End Property
    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadAudit()
        Me._Audit=Nothing
    End Sub
    ''' <summary>
    ''' Same as loadSupplier but for the audit-trail link; the existing object is reused only when
    ''' reload is False and its key matches _auditno.
    ''' </summary>
    Public Sub loadAudit(Optional ByVal reload As Boolean = False, optional byval cached as boolean = false)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set - loadAudit")
            End If
        End If
        If NOT _auditno.HasValue Then
            _Audit = Nothing
            Exit Sub
        End If
        If Not (
                    (_Audit IsNot Nothing AndAlso Not reload) AndAlso _Audit IsNot Nothing AndAlso _
                        _Audit.__primarykey = _auditno
                    ) Then
            if cached then
                 _Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
            else
                 _Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
            end if
        End If
    End Sub
    ''' <summary>
    ''' Like setSupplier: writes _auditno straight from the object's key and notifies "auditno" only
    ''' when the key actually changes or nothing was held before.
    ''' </summary>
    Public Sub setAudit(ob As melredor.Common.C_Audit_Trail)
        Dim changed As Boolean
        If isloadedAudit Then
            If Not (Me.Audit Is ob) Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If

        Me._Audit = ob

        If ob Is Nothing Then
            Me._auditno = Nothing
        ElseIf Me._auditno.HasValue AndAlso (Me._auditno = ob.__primarykey) Then
            changed = False
        Else
            Me._auditno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If

        If changed Then PropertyHasChanged("auditno")
    End Sub

    <DataMember> Public Overridable Property payment_date As DateTime?
        Get
            Return _payment_date
        End Get
        Set(value As DateTime?)
            
            dim changed as Boolean = False

            Dim new_value As Object = PropertyModify("payment_date",value)

            value = CType(new_value,DateTime?)

            If NOT value.HasValue AndAlso Me._payment_date.HasValue Then
                    changed=True
            ElseIf value.HasValue AndAlso (NOT value.Equals(Me._payment_date)) Then
                changed=True
            End If

            If changed Then
                Me._payment_date = value
                PropertyHasChanged("payment_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain nullable date with no defaulting; it stays Nothing unless something assigns it.
    ''' </summary>
    <DataMember> Public Overridable Property date_created As DateTime?
        Get
            Return _date_created
        End Get
        Set(value As DateTime?)
            
            dim changed as Boolean = False

            Dim new_value As Object = PropertyModify("date_created",value)

            value = CType(new_value,DateTime?)

            If NOT value.HasValue AndAlso Me._date_created.HasValue Then
                    changed=True
            ElseIf value.HasValue AndAlso (NOT value.Equals(Me._date_created)) Then
                changed=True
            End If

            If changed Then
                Me._date_created = value
                PropertyHasChanged("date_created")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property target_payment_date As DateTime?
        Get
            Return _target_payment_date
        End Get
        Set(value As DateTime?)
            
            dim changed as Boolean = False

            Dim new_value As Object = PropertyModify("target_payment_date",value)

            value = CType(new_value,DateTime?)

            If NOT value.HasValue AndAlso Me._target_payment_date.HasValue Then
                    changed=True
            ElseIf value.HasValue AndAlso (NOT value.Equals(Me._target_payment_date)) Then
                changed=True
            End If

            If changed Then
                Me._target_payment_date = value
                PropertyHasChanged("target_payment_date")
            End If
        End Set
    End Property
#End Region

#Region "System"
    ''' <summary>
    ''' Field-name-to-type map passed to SanitizeDictionary. Supplier and Audit are listed with the
    ''' type of their keys, giving 13 entries; the initial capacity of 11 is only a starting size,
    ''' and the dictionary grows as needed.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(11)
        d("cr_reconno") = GetType(Integer)
        d("supplierno") = GetType(Integer?)
        d("Supplier") = GetType(Integer?)
        d("amount_payable") = GetType(Decimal)
        d("statement_date") = GetType(DateTime?)
        d("statement_date_print") = GetType(DateTime?)
        d("statement_balance") = GetType(Decimal)
        d("is_paid") = GetType(Boolean)
        d("auditno") = GetType(Integer?)
        d("Audit") = GetType(Integer?)
        d("payment_date") = GetType(DateTime?)
        d("date_created") = GetType(DateTime?)
        d("target_payment_date") = GetType(DateTime?)
        Return d
    End Function

    ''' <summary>
    ''' Shadows the base member so callers reach this type's field map through the shared method.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly: no PropertyModify, no clamping, no existence checks, no
    ''' notification, and held Supplier or Audit objects are not cleared. Keys missing from dict
    ''' leave their fields as they were.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize as Boolean = false)
        If sanitize then
            dict = _SanitizeDictionary(dict)
        End If
        Dim value As Object = Nothing
        If dict.TryGetValue("cr_reconno", value) Then
            If value Is DBNull.Value Then
                ' DBNull on a non-nullable field stores that type's default, so the key becomes 0,
                ' the amounts become 0 and is_paid becomes False.
                _cr_reconno = Nothing
            Else
                _cr_reconno = CInt(value)
            End If
        End If
        If dict.TryGetValue("supplierno", value) Then
            If value Is DBNull.Value Then
                _supplierno = Nothing
            Else
                ' Unlike the setter, 0 is kept as 0 rather than turned into Nothing.
                _supplierno = CType(value, Integer?)
            End If
        End If
        If dict.TryGetValue("amount_payable", value) Then
            If value Is DBNull.Value Then
                _amount_payable = Nothing
            Else
                _amount_payable = CDec(value)
            End If
        End If
        If dict.TryGetValue("statement_date", value) Then
            If value Is DBNull.Value Then
                _statement_date = Nothing
            Else
                _statement_date = CType(value, DateTime?)
            End If
        End If
        If dict.TryGetValue("statement_date_print", value) Then
            If value Is DBNull.Value Then
                _statement_date_print = Nothing
            Else
                _statement_date_print = CType(value, DateTime?)
            End If
        End If
        If dict.TryGetValue("statement_balance", value) Then
            If value Is DBNull.Value Then
                _statement_balance = Nothing
            Else
                _statement_balance = CDec(value)
            End If
        End If
        If dict.TryGetValue("is_paid", value) Then
            If value Is DBNull.Value Then
                _is_paid = Nothing
            Else
                _is_paid = CBool(value)
            End If
        End If
        If dict.TryGetValue("auditno", value) Then
            If value Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = CType(value, Integer?)
            End If
        End If
        If dict.TryGetValue("payment_date", value) Then
            If value Is DBNull.Value Then
                _payment_date = Nothing
            Else
                _payment_date = CType(value, DateTime?)
            End If
        End If
        If dict.TryGetValue("date_created", value) Then
            If value Is DBNull.Value Then
                _date_created = Nothing
            Else
                _date_created = CType(value, DateTime?)
            End If
        End If
        If dict.TryGetValue("target_payment_date", value) Then
            If value Is DBNull.Value Then
                _target_payment_date = Nothing
            Else
                _target_payment_date = CType(value, DateTime?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns raw field values with nullable fields boxed or Nothing; the related objects are not
    ''' included, and the keys match those read by _FromDictionary.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(11)
        d("cr_reconno") = Me._cr_reconno
        d("supplierno") = Me._supplierno
        d("amount_payable") = Me._amount_payable
        d("statement_date") = Me._statement_date
        d("statement_date_print") = Me._statement_date_print
        d("statement_balance") = Me._statement_balance
        d("is_paid") = Me._is_paid
        d("auditno") = Me._auditno
        d("payment_date") = Me._payment_date
        d("date_created") = Me._date_created
        d("target_payment_date") = Me._target_payment_date
        Return d
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns absent from it are skipped. The
    ''' typed getters expect a column type that matches the field.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader as System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("cr_reconno", idx) Then
            If reader.IsDBNull(idx) Then
                _cr_reconno = Nothing
            Else
                _cr_reconno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("supplierno", idx) Then
            If reader.IsDBNull(idx) Then
                _supplierno = Nothing
            Else
                _supplierno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("amount_payable", idx) Then
            If reader.IsDBNull(idx) Then
                _amount_payable = Nothing
            Else
                _amount_payable = reader.GetDecimal(idx)
                ' Only the upper bound from MaxValuePrecisionScale(12,2) is applied here; values
                ' below the minimum are stored as read.
                _amount_payable = Math.Min(_amount_payable , MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("statement_date", idx) Then
            If reader.IsDBNull(idx) Then
                _statement_date = Nothing
            Else
                _statement_date = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("statement_date_print", idx) Then
            If reader.IsDBNull(idx) Then
                _statement_date_print = Nothing
            Else
                _statement_date_print = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("statement_balance", idx) Then
            If reader.IsDBNull(idx) Then
                _statement_balance = Nothing
            Else
                _statement_balance = reader.GetDecimal(idx)
                ' Same upper-bound cap as amount_payable, applied after reading.
                _statement_balance = Math.Min(_statement_balance , MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("is_paid", idx) Then
            If reader.IsDBNull(idx) Then
                ' DBNull gives False, since the field is a plain Boolean.
                _is_paid = Nothing
            Else
                _is_paid = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                ' The value is stored as read, so a 0 in the column stays 0.
                _auditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("payment_date", idx) Then
            If reader.IsDBNull(idx) Then
                _payment_date = Nothing
            Else
                _payment_date = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("date_created", idx) Then
            If reader.IsDBNull(idx) Then
                _date_created = Nothing
            Else
                _date_created = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("target_payment_date", idx) Then
            If reader.IsDBNull(idx) Then
                _target_payment_date = Nothing
            Else
                _target_payment_date = reader.GetDateTime(idx)
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
