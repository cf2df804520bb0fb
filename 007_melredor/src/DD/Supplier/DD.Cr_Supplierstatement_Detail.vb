' Maps one row of the CR_SUPPLIERSTATEMENT_DETAIL table to an object keyed by detailno, with links
' to a supplier and a reconciliation, a reference text, debit and credit amounts, an allocation
' note and a date. Each setter passes the incoming value through PropertyModify and compares the
' result with the stored field, so PropertyHasChanged fires only on a real change. Each of the two
' foreign keys pairs a nullable number with a lazily loaded object: the number setter drops the
' cached object, the load method fills it from the _ddx context, and the set method writes both
' sides. Rows come in through _FromDictionary or _FromSQLReader, which write fields directly and
' skip every setter rule, and go out through _ToDictionary.
Imports FirebirdSql.Data.FirebirdClient
Imports System.Collections.Generic
Imports  System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Supplier
''' <summary>
''' DataMember properties form the serialized shape; the linked objects and the base-class key
''' properties carry IgnoreDataMember, and the links also carry JsonIgnore, so a serialized record
''' holds only column values.
''' </summary>
<Serializable()> <DataContract()> Public Class Cr_Supplierstatement_Detail

    Inherits DDbase
#Region " Class Overrides "

    Public Sub New()

    End Sub

    <IgnoreDataMember> Public Overrides ReadOnly Property __table() As String
        Get
            Return "CR_SUPPLIERSTATEMENT_DETAIL"
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes go through detailno, so a write by the base class still passes through
    ''' PropertyModify and raises the change notice; the Object value is converted to Integer on
    ''' assignment.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey() As Object
        Get
            Return detailno
        End Get
        Set(ByVal value As Object)
            detailno = value
        End Set
    End Property
    <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "detailno"
        End Get
    End Property

    ''' <summary>
    ''' Plain string form of the key, for example 42 gives "42".
    ''' </summary>
    Public ReadOnly Property detailno_NiceID As String
        Get
            Return detailno.ToString
        End Get
    End Property


#End Region


    ' Fields

    Private _detailno As Integer

    ''' <summary>
    ''' _Supplier caches the row for _supplierno; Nothing here means only that it is not loaded, not
    ''' that no supplier exists.
    ''' </summary>
    Private _supplierno As Integer?
    Private _Supplier As melredor.Supplier.Crmaster = Nothing

    Private _cr_reconno As Integer?
    Private _Cr_Recon As melredor.Supplier.Cr_Recon = Nothing

    ''' <summary>
    ''' The setters cap reference at 255 characters and allocationnote at 60, and clamp debit and
    ''' credit to the precision 11, scale 2 range.
    ''' </summary>
    Private _reference As String
    Private _debit As Decimal
    Private _credit As Decimal
    Private _allocationnote As String
    Private _datum As Date?


    ' Properties
    <DataMember> Public Overridable Property detailno() As Integer
        Get
            Return _detailno
        End Get
        Set(ByVal value As Integer)
            Dim iModified As Boolean = False
            ' PropertyModify may replace the value, so the change test compares its result rather
            ' than the caller's value.
            value = Me.PropertyModify("detailno", value)
            If _detailno <> value Then
                iModified = True
            End If
            If iModified Then
                _detailno = value
                PropertyHasChanged("detailno")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property supplierno() As Integer?
        Get
            Return _supplierno
        End Get
        Set(ByVal value As Integer?)
            If value = Nothing Then value = Nothing
            Dim iModified As Boolean = False
            value = Me.PropertyModify("supplierno", value)
            ' Nothing to Nothing is no change; Equals on the nullable handles a value against a
            ' stored Nothing.
            If value Is Nothing Then
                If Not _supplierno Is Nothing Then
                    iModified = True
                End If
            ElseIf Not value.Equals(_supplierno) Then
                iModified = True
            End If
            If iModified Then
                If Not _ddx Is Nothing Then
                    ' The existence check runs only with a context, a non-null key, no load in
                    ' progress and __checkForeignExists set; the throw comes before any field is
                    ' written, so a failed set keeps the old key.
                    If value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Supplier.Crmaster)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Cr_Supplierstatement_Detail]", value))
                    End If
                End If
                ' Clearing the cache makes the next Supplier access fetch the row for the new key
                ' instead of returning the old supplier.
                _Supplier = Nothing
                _supplierno = value
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember, ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Supplier() As melredor.Supplier.Crmaster
        Get
            ' A null key returns Nothing without touching the context.
            If _supplierno Is Nothing Then Return Nothing
            If _Supplier Is Nothing Then
                ' With __AutoLoad off, callers must call loadSupplier first; with it on,
                ' loadSupplier returns quietly when there is no context, so this can still return
                ' Nothing for a set key.
                If __AutoLoad Then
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
            If Not supplierno.HasValue Then Return Nothing
            Return supplierno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether the cache is filled, not whether the cached row matches the current
    ''' key.
    ''' </summary>
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fetch; cached selects LoadCached over Load.
    ''' </summary>
    Public Sub loadSupplier(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim context As MelreDorContext = _ddx
        If context Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadSupplier")
        End If
        If _supplierno Is Nothing Then
            _Supplier = Nothing
            Exit Sub
        End If
        ' Fetches when nothing is cached, when reload is asked, or when the cached row's key
        ' differs; for example _supplierno 7 with a cached supplier keyed 5 triggers a fetch.
        If _Supplier Is Nothing OrElse reload OrElse _Supplier.__primarykey <> _supplierno Then
            If cached Then
                _Supplier = context.LoadCached(Of melredor.Supplier.Crmaster)(_supplierno)
            Else
                _Supplier = context.Load(Of melredor.Supplier.Crmaster)(_supplierno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the object and key together without going through the supplierno setter, so there is
    ''' no PropertyModify and no existence check; the change notice reports on supplierno.
    ''' </summary>
    Public Sub setSupplier(ob As melredor.Supplier.Crmaster)
        Dim iModified As Boolean
        If isloadedSupplier() Then
            ' Supplier is known to be loaded here, so this getter returns the cache without
            ' fetching.
            If Not Supplier Is ob Then
                iModified = True
            Else
                iModified = False
            End If
        Else
            iModified = True
        End If
        _Supplier = ob
        If ob Is Nothing Then
            _supplierno = Nothing
        Else
            ' With a non-null ob the key alone decides the notice: nothing loaded and _supplierno
            ' 7 with an ob keyed 7 fills the cache but raises no notice. With a Nothing ob and
            ' nothing loaded the notice fires even if the key was already Nothing.
            If Not _supplierno Is Nothing AndAlso _supplierno = ob.__primarykey Then
                iModified = False
            Else
                _supplierno = ob.__primarykey
                iModified = True
            End If
        End If
        If iModified Then PropertyHasChanged("supplierno")
    End Sub

    ''' <summary>
    ''' Same pattern as supplierno, checked against CR_RECON.
    ''' </summary>
    <DataMember> Public Overridable Property cr_reconno() As Integer?
        Get
            Return _cr_reconno
        End Get
        Set(ByVal value As Integer?)
            If value = Nothing Then value = Nothing
            Dim iModified As Boolean = False
            value = Me.PropertyModify("cr_reconno", value)
            If value Is Nothing Then
                If Not _cr_reconno Is Nothing Then
                    iModified = True
                End If
            ElseIf Not value.Equals(_cr_reconno) Then
                iModified = True
            End If
            If iModified Then
                If Not _ddx Is Nothing Then
                    If value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Supplier.Cr_Recon)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("CR_RECON #{0} Does Not Exist In Database [Cr_Supplierstatement_Detail]", value))
                    End If
                End If
                ' Drops the cached reconciliation so Cr_Recon reloads for the new key.
                _Cr_Recon = Nothing
                _cr_reconno = value
                PropertyHasChanged("cr_reconno")
            End If
        End Set
    End Property

    <IgnoreDataMember, JsonIgnore(), ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Cr_Recon() As melredor.Supplier.Cr_Recon
        Get
            ' Null key gives Nothing; otherwise this follows the same load-or-throw rule as
            ' Supplier.
            If _cr_reconno Is Nothing Then Return Nothing
            If _Cr_Recon Is Nothing Then
                If __AutoLoad Then
                    loadCr_Recon()
                Else
                    Throw New System.Exception("Attempted to access Cr_Recon before calling loadCr_Recon [CR_RECON]")
                End If
            End If
            Return _Cr_Recon
        End Get
    End Property
    Public ReadOnly Property cr_reconno_NiceID As String
        Get
            If Not cr_reconno.HasValue Then Return Nothing
            Return cr_reconno.ToString()
        End Get
    End Property
    Public Function isloadedCr_Recon() As Boolean
        If _Cr_Recon Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadCr_Recon()
        _Cr_Recon = Nothing
    End Sub
    Public Sub loadCr_Recon(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim context As MelreDorContext = _ddx
        If context Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadCr_Recon")
        End If
        If _cr_reconno Is Nothing Then
            _Cr_Recon = Nothing
            Exit Sub
        End If
        ' Same refetch rule as loadSupplier: empty cache, reload, or a cached key that no longer
        ' matches.
        If _Cr_Recon Is Nothing OrElse reload OrElse _Cr_Recon.__primarykey <> _cr_reconno Then
            If cached Then
                _Cr_Recon = context.LoadCached(Of melredor.Supplier.Cr_Recon)(_cr_reconno)
            Else
                _Cr_Recon = context.Load(Of melredor.Supplier.Cr_Recon)(_cr_reconno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors setSupplier for the reconciliation link, with the same notice rules.
    ''' </summary>
    Public Sub setCr_Recon(ob As melredor.Supplier.Cr_Recon)
        Dim iModified As Boolean
        If isloadedCr_Recon() Then
            If Not Cr_Recon Is ob Then
                iModified = True
            Else
                iModified = False
            End If
        Else
            iModified = True
        End If
        _Cr_Recon = ob
        If ob Is Nothing Then
            _cr_reconno = Nothing
        Else
            If Not _cr_reconno Is Nothing AndAlso _cr_reconno = ob.__primarykey Then
                iModified = False
            Else
                _cr_reconno = ob.__primarykey
                iModified = True
            End If
        End If
        If iModified Then PropertyHasChanged("cr_reconno")
    End Sub

    <DataMember> Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(ByVal Value As String)
            Dim iModified As Boolean = False
            ' Truncation marks the value as modified by itself, so a 300-character value whose
            ' first 255 characters equal the stored text is still stored and still raises the
            ' notice.
            If Not Value Is Nothing Then
                If Value.Length > 255 Then
                    Value = Value.Substring(0, 255)
                    iModified = True
                End If
            End If
            Value = Me.PropertyModify("reference", Value)
            If Value Is Nothing Then
                If Not _reference Is Nothing Then
                    iModified = True
                End If
            ElseIf Not Value.Equals(_reference) Then
                iModified = True
            End If
            If iModified Then
                _reference = Value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set(ByVal Value As Decimal)
            Dim iModified As Boolean = False
            ' Clamping is skipped while the context is loading, so values read from the database
            ' are kept as they are; it applies when there is no context at all.
            If Value > MaxValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MaxValuePrecisionScale(11, 2)
            If Value < MinValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MinValuePrecisionScale(11, 2)
            Value = Me.PropertyModify("debit", Value)
            ' The change test uses the clamped and PropertyModify-adjusted value, so writing an
            ' out-of-range number twice raises the notice only once.
            If _debit <> Value Then
                iModified = True
            End If
            If iModified Then
                _debit = Value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set(ByVal Value As Decimal)
            Dim iModified As Boolean = False
            ' Same clamping and loading exception as debit.
            If Value > MaxValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MaxValuePrecisionScale(11, 2)
            If Value < MinValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MinValuePrecisionScale(11, 2)
            Value = Me.PropertyModify("credit", Value)
            If _credit <> Value Then
                iModified = True
            End If
            If iModified Then
                _credit = Value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property allocationnote() As String
        Get
            Return _allocationnote
        End Get
        Set(ByVal Value As String)
            Dim iModified As Boolean = False
            ' Same truncation rule as reference, at 60 characters.
            If Not Value Is Nothing Then
                If Value.Length > 60 Then
                    Value = Value.Substring(0, 60)
                    iModified = True
                End If
            End If
            Value = Me.PropertyModify("allocationnote", Value)
            If Value Is Nothing Then
                If Not _allocationnote Is Nothing Then
                    iModified = True
                End If
            ElseIf Not Value.Equals(_allocationnote) Then
                iModified = True
            End If
            If iModified Then
                _allocationnote = Value
                PropertyHasChanged("allocationnote")
            End If
        End Set
    End Property

    <DataMember> Public Overridable Property datum() As Date?
        Get
            Return _datum
        End Get
        Set(value As Date?)
            Dim iModified As Boolean = False
            ' Dates get no range check; only PropertyModify can alter them.
            value = Me.PropertyModify("datum", value)
            If value Is Nothing Then
                If Not _datum Is Nothing Then
                    iModified = True
                End If
            ElseIf Not value.Equals(_datum) Then
                iModified = True
            End If
            If iModified Then
                _datum = value
                PropertyHasChanged("datum")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Field name to type map that the base sanitizer uses to filter and convert incoming
    ''' dictionaries; it also lists Supplier and Cr_Recon typed as Integer?.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ff As New Dictionary(Of String, Type)(8)
        ff("detailno") = GetType(Integer)
        ff("supplierno") = GetType(Integer?)
        ff("Supplier") = GetType(Integer?)
        ff("cr_reconno") = GetType(Integer?)
        ff("Cr_Recon") = GetType(Integer?)
        ff("reference") = GetType(String)
        ff("debit") = GetType(Decimal)
        ff("credit") = GetType(Decimal)
        ff("allocationnote") = GetType(String)
        ff("datum") = GetType(Date?)
        Return ff
    End Function
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes backing fields directly: no PropertyModify, truncation, clamping, existence check or
    ''' change notice, and cached linked objects stay as they are. Absent keys leave their field
    ''' untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim v As Object = Nothing
        If dict.TryGetValue("detailno", v) Then
            If v Is DBNull.Value Then
                ' Assigning Nothing to an Integer stores 0, so a DBNull key becomes 0 rather than
                ' staying empty.
                _detailno = Nothing
            Else
                _detailno = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("supplierno", v) Then
            If v Is DBNull.Value Then
                _supplierno = Nothing
            Else
                _supplierno = CType(v, Integer?)
            End If
        End If
        If dict.TryGetValue("cr_reconno", v) Then
            If v Is DBNull.Value Then
                _cr_reconno = Nothing
            Else
                _cr_reconno = CType(v, Integer?)
            End If
        End If
        If dict.TryGetValue("reference", v) Then
            If v Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = CType(v, String)
            End If
        End If
        If dict.TryGetValue("debit", v) Then
            If v Is DBNull.Value Then
                ' As with the key, DBNull becomes 0 for the Decimal amounts.
                _debit = Nothing
            Else
                _debit = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("credit", v) Then
            If v Is DBNull.Value Then
                _credit = Nothing
            Else
                _credit = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("allocationnote", v) Then
            If v Is DBNull.Value Then
                _allocationnote = Nothing
            Else
                _allocationnote = CType(v, String)
            End If
        End If
        If dict.TryGetValue("datum", v) Then
            If v Is DBNull.Value Then
                _datum = Nothing
            Else
                _datum = CType(v, Date?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Null keys, strings and dates go out as Nothing, not DBNull, and the linked objects are not
    ''' included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(8)
        dict("detailno") = _detailno
        dict("supplierno") = _supplierno
        dict("cr_reconno") = _cr_reconno
        dict("reference") = _reference
        dict("debit") = _debit
        dict("credit") = _credit
        dict("allocationnote") = _allocationnote
        dict("datum") = _datum
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column name to reader ordinal; a column missing from it is skipped and keeps its
    ''' current value, like a missing dictionary key.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("detailno", idx) Then
            If reader.IsDBNull(idx) Then
                _detailno = Nothing
            Else
                ' GetInt32 requires the column to come back as a 32-bit integer; other types make
                ' the typed getter fail.
                _detailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("supplierno", idx) Then
            If reader.IsDBNull(idx) Then
                _supplierno = Nothing
            Else
                _supplierno = CType(reader.GetInt32(idx), Integer?)
            End If
        End If
        If colidx.TryGetValue("cr_reconno", idx) Then
            If reader.IsDBNull(idx) Then
                _cr_reconno = Nothing
            Else
                _cr_reconno = CType(reader.GetInt32(idx), Integer?)
            End If
        End If
        If colidx.TryGetValue("reference", idx) Then
            If reader.IsDBNull(idx) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("debit", idx) Then
            If reader.IsDBNull(idx) Then
                _debit = Nothing
            Else
                ' Read as Decimal without the setter's clamping, so stored amounts are kept
                ' exactly.
                _debit = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("credit", idx) Then
            If reader.IsDBNull(idx) Then
                _credit = Nothing
            Else
                _credit = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("allocationnote", idx) Then
            If reader.IsDBNull(idx) Then
                _allocationnote = Nothing
            Else
                _allocationnote = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("datum", idx) Then
            If reader.IsDBNull(idx) Then
                _datum = Nothing
            Else
                ' The DateTime is wrapped as a nullable so DBNull and real dates share the Date?
                ' field.
                _datum = CType(reader.GetDateTime(idx), Date?)
            End If
        End If
    End Sub
End Class
End Namespace
