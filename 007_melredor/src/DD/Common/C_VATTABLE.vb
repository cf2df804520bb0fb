' Represents one row of the C_VATTABLE table as an entity derived from DDbase, keyed by the
' integer vatno and holding an optional reference to a C_Tax_System row through taxsystemno. Every
' public setter passes its value through PropertyModify and calls PropertyHasChanged only when the
' stored value actually differs, after truncating strings or clamping the two decimal rates. The
' bulk loaders _FromDictionary and _FromSQLReader, and the export _ToDictionary, read and write
' the backing fields directly, so none of that setter logic runs for them. The related tax-system
' row is cached in _Taxsystem; loadTaxsystem or setTaxsystem fills it, and the taxsystemno setter
' clears it whenever the key changes.
Imports System.Data
Imports System.ComponentModel
Imports melredor.DD
Imports melredor.Common
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.Common
    ''' <summary>
    ''' The class is marked for both binary and data-contract serialization; only members tagged
    ''' DataMember take part in the data-contract form, which is why the mapping overrides below
    ''' carry IgnoreDataMember.
    ''' </summary>
    <Serializable()> _
    <DataContract()> _
    Public Class C_Vattable
        Inherits DDbase

        ''' <summary>
        ''' Table name the base class uses for this entity; like the other mapping overrides, it is
        ''' kept out of serialized output.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "C_VATTABLE"
            End Get
        End Property

        ''' <summary>
        ''' Untyped access to the key for base-class code; the setter goes through the vatno
        ''' property, so it runs PropertyModify and the change notification, and an Object that
        ''' cannot convert to Integer fails at that assignment.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return vatno
            End Get
            Set(ByVal value As Object)
                vatno = value
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "vatno"
            End Get
        End Property

        ''' <summary>
        ''' Key as text; vatno is a non-nullable Integer, so this never returns Nothing, and an
        ''' unset key gives "0".
        ''' </summary>
        Public ReadOnly Property vatno_NiceID() As String
            Get
                Return vatno.ToString()
            End Get
        End Property

        Private _vatno As Integer

        '''<summary>
        '''<para>Momsnummer (PK)</para>
        '''</summary>
        '''<remarks>C_VATTABLE.VATNO: Momsnummer (PK)</remarks>
        <DataMember()> _
        Overridable Property vatno() As Integer
            Get
                Return _vatno
            End Get
            Set(ByVal value As Integer)
                Dim haschanged As Boolean = False

                ' PropertyModify runs before the comparison, so its return value is what gets
                ' compared and stored; PropertyHasChanged fires only when that value differs, so
                ' writing the same number twice raises no notification.
                value = PropertyModify("vatno", value)

                If _vatno <> value Then haschanged = True
                If haschanged Then
                    _vatno = value
                    PropertyHasChanged("vatno")
                End If
            End Set
        End Property

        Private _description As String

        '''<summary>
        '''<para>Beskrivelse</para>
        '''</summary>
        '''<remarks>C_VATTABLE.DESCRIPTION: Beskrivelse</remarks>
        <DataMember()> _
        Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim haschanged As Boolean = False

                ' Values longer than 255 characters are cut to their first 255, so a 300-character
                ' text keeps characters 0 to 254; a cut always counts as a change, even if the
                ' result equals the stored text.
                If Not value Is Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        haschanged = True
                    End If
                End If

                value = PropertyModify("description", value)

                ' Nothing and a string are compared separately because calling Equals on Nothing
                ' would throw; Nothing replacing Nothing is no change, and String.Equals is
                ' ordinal and case-sensitive, so "Abc" replacing "abc" is a change.
                If value Is Nothing Then
                    If Not _description Is Nothing Then haschanged = True
                Else
                    If Not value.Equals(_description) Then haschanged = True
                End If
                If haschanged Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        Private _fixed As Boolean

        '''<summary>
        '''<para>Fast sats på hvert kvitteringslinje</para>
        '''</summary>
        '''<remarks>C_VATTABLE.FIXED: Fast sats på hvert kvitteringslinje</remarks>
        <DataMember()> _
        Overridable Property [fixed]() As Boolean
            Get
                Return _fixed
            End Get
            Set(ByVal value As Boolean)
                Dim haschanged As Boolean = False

                value = PropertyModify("fixed", value)

                If _fixed <> value Then haschanged = True
                If haschanged Then
                    _fixed = value
                    PropertyHasChanged("fixed")
                End If
            End Set
        End Property

        Private _identification As String

        '''<summary>
        '''<para>Hvordan identifisere momsliste</para>
        '''</summary>
        '''<remarks>C_VATTABLE.IDENTIFICATION: Hvordan identifisere momsliste</remarks>
        <DataMember()> _
        Overridable Property identification() As String
            Get
                Return _identification
            End Get
            Set(ByVal value As String)
                Dim haschanged As Boolean = False

                ' Same 255-character cut as description, applied before PropertyModify so the hook
                ' only ever sees the truncated text.
                If Not value Is Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        haschanged = True
                    End If
                End If

                value = PropertyModify("identification", value)

                If value Is Nothing Then
                    If Not _identification Is Nothing Then haschanged = True
                Else
                    If Not value.Equals(_identification) Then haschanged = True
                End If
                If haschanged Then
                    _identification = value
                    PropertyHasChanged("identification")
                End If
            End Set
        End Property

        Private _nota As String

        '''<summary>
        '''<para>OPTIONAL</para>
        '''</summary>
        '''<remarks>C_VATTABLE.NOTA: OPTIONAL</remarks>
        <DataMember()> _
        Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                ' Unlike the other strings, nota has no length cut; text of any length is passed
                ' to PropertyModify and stored.
                Dim haschanged As Boolean = False

                value = PropertyModify("nota", value)

                If value Is Nothing Then
                    If Not _nota Is Nothing Then haschanged = True
                Else
                    If Not value.Equals(_nota) Then haschanged = True
                End If
                If haschanged Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property

        Private _ouaccessno As Integer

        '''<summary>
        '''<para>Hvilken ouaccess som momstabell gjelder.</para>
        '''</summary>
        '''<remarks>C_VATTABLE.OUACCESSNO: Hvilken ouaccess som momstabell gjelder.</remarks>
        <DataMember()> _
        Overridable Property ouaccessno() As Integer
            Get
                Return _ouaccessno
            End Get
            Set(ByVal value As Integer)
                Dim haschanged As Boolean = False

                value = PropertyModify("ouaccessno", value)

                If _ouaccessno <> value Then haschanged = True
                If haschanged Then
                    _ouaccessno = value
                    PropertyHasChanged("ouaccessno")
                End If
            End Set
        End Property

        Private _rate As Decimal

        '''<summary>
        '''<para>Momsats</para>
        '''</summary>
        '''<remarks>C_VATTABLE.RATE: Momsats</remarks>
        <DataMember()> _
        Overridable Property rate() As Decimal
            Get
                Return _rate
            End Get
            Set(ByVal value As Decimal)
                Dim haschanged As Boolean = False


                ' Values above what Main.MaxValuePrecisionScale(8, 4) returns are clamped to it,
                ' but only when no context is attached or the context is not loading; during a
                ' load the value is kept as given.
                If value > Main.MaxValuePrecisionScale(8, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(8, 4)
                    End If
                End If
                ' The lower bound is applied the same way, so outside a load the rate always lies
                ' between the two bounds before PropertyModify sees it.
                If value < Main.MinValuePrecisionScale(8, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(8, 4)
                    End If
                End If

                value = PropertyModify("rate", value)

                If _rate <> value Then haschanged = True
                If haschanged Then
                    _rate = value
                    PropertyHasChanged("rate")
                End If
            End Set
        End Property

        Private _rate_per As Decimal

        '''<summary>
        '''<para>Momsats per tHer</para>
        '''</summary>
        '''<remarks>C_VATTABLE.RATE_PER: Momsats per tHer</remarks>
        <DataMember()> _
        Overridable Property rate_per() As Decimal
            Get
                Return _rate_per
            End Get
            Set(ByVal value As Decimal)
                Dim haschanged As Boolean = False


                ' rate_per uses the same bounds and the same loading exemption as rate.
                If value > Main.MaxValuePrecisionScale(8, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(8, 4)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(8, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(8, 4)
                    End If
                End If

                value = PropertyModify("rate_per", value)

                If _rate_per <> value Then haschanged = True
                If haschanged Then
                    _rate_per = value
                    PropertyHasChanged("rate_per")
                End If
            End Set
        End Property

        Private _vatkode As String

        '''<summary>
        '''<para>momskode for regenskapsprogrammet</para>
        '''</summary>
        '''<remarks>C_VATTABLE.VATKODE: momskode for regenskapsprogrammet</remarks>
        <DataMember()> _
        Overridable Property vatkode() As String
            Get
                Return _vatkode
            End Get
            Set(ByVal value As String)
                Dim haschanged As Boolean = False

                ' vatkode is limited to 3 characters, so "25AB" becomes "25A"; as with the other
                ' cuts, this is reported as a change.
                If Not value Is Nothing Then
                    If value.Length > 3 Then
                        value = value.Substring(0, 3)
                        haschanged = True
                    End If
                End If

                value = PropertyModify("vatkode", value)

                If value Is Nothing Then
                    If Not _vatkode Is Nothing Then haschanged = True
                Else
                    If Not value.Equals(_vatkode) Then haschanged = True
                End If
                If haschanged Then
                    _vatkode = value
                    PropertyHasChanged("vatkode")
                End If
            End Set
        End Property

        Private _taxsystemno As Nullable(Of Integer)

        ''' <summary>
        ''' Skattesystem (dersom det brukes flere ulike lands-skattesystem)
        ''' </summary>
        ''' <remarks>C_VATTABLE.TAXSYSTEMNO: Skattesystem (dersom det brukes flere ulike lands-skattesystem)</remarks>
        <DataMember()> _
        Overridable Property taxsystemno() As Nullable(Of Integer)
            Get
                Return _taxsystemno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Zero is treated as no tax system, so 0 and Nothing both store an empty key and
                ' skip the existence check below.
                If value.HasValue AndAlso value = 0 Then value = Nothing

                Dim haschanged As Boolean = False

                value = PropertyModify("taxsystemno", value)

                ' Clearing an already empty key is no change; Nullable Equals compares the held
                ' integers, so 5 over 5 is no change while 5 over an empty key is.
                If Not value.HasValue Then
                    If _taxsystemno.HasValue Then haschanged = True
                Else
                    If Not value.Equals(_taxsystemno) Then haschanged = True
                End If
                If haschanged Then
                    ' The referenced row is checked only when a context is attached, a key is set,
                    ' the context is not loading and __checkForeignExists is on; a missing
                    ' C_TAX_SYSTEM row throws DatabaseNotFoundException before any field is
                    ' written, so the old key stays in place.
                    If Not (_ddx Is Nothing) AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Tax_System)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_TAX_SYSTEM #{0} Does Not Exist In Database [C_Vattable]", value))
                        End If
                    End If
                    ' The cached object is dropped on every key change, so the Taxsystem property
                    ' cannot return a row that belongs to the old key.
                    _Taxsystem = Nothing
                    _taxsystemno = value
                    PropertyHasChanged("taxsystemno")
                End If
            End Set
        End Property

        Private _Taxsystem As Global.melredor.Common.C_Tax_System = Nothing
        ''' <summary>
        ''' Kept out of JSON and data-contract output, so those serializers write only taxsystemno
        ''' and not the loaded row.
        ''' </summary>
        <Browsable(True)> _
        <JsonIgnore()> _
        <IgnoreDataMember()> _
        Overridable ReadOnly Property Taxsystem() As Global.melredor.Common.C_Tax_System
            Get
                ' With no key, the getter returns Nothing without touching the database. Otherwise
                ' an empty cache is filled when __AutoLoad is on and throws when it is off, so
                ' callers without auto-load must call loadTaxsystem first.
                If Not _taxsystemno.HasValue Then Return Nothing
                If _Taxsystem Is Nothing Then
                    ' If no MelreDorContext is attached, loadTaxsystem returns quietly under
                    ' auto-load, and the getter then returns Nothing even though a key is set.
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
        ''' Key as text, or Nothing when no tax system is set, unlike vatno_NiceID, which always
        ''' returns a value.
        ''' </summary>
        Public ReadOnly Property taxsystemno_NiceID() As String
            Get
                If Not taxsystemno.HasValue Then Return Nothing
                Return taxsystemno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' True only when a row object is held in the cache.
        ''' </summary>
        Public Function isloadedTaxsystem() As Boolean
            If _Taxsystem Is Nothing Then Return False
            Return True
        End Function


        ''' <summary>
        ''' Drops the cached row without touching taxsystemno, so the next Taxsystem access reloads
        ''' or throws, depending on __AutoLoad.
        ''' </summary>
        Public Sub unloadTaxsystem()
            _Taxsystem = Nothing
        End Sub


        ''' <summary>
        ''' Fills the cache from the attached context: reload forces a fresh fetch, and cached
        ''' chooses LoadCached over Load. Without a context it exits silently under auto-load and
        ''' throws otherwise.
        ''' </summary>
        Public Sub loadTaxsystem(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim db As MelreDorContext = DirectCast(_ddx, MelreDorContext)
            If db Is Nothing Then
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadTaxsystem")
            End If

            ' No key means no row, so the cache is cleared and nothing is fetched.
            If Not _taxsystemno.HasValue Then
                _Taxsystem = Nothing
                Exit Sub
            End If

            ' Without reload, a cached row whose key equals taxsystemno is kept, while a cached
            ' row with a different key is fetched again.
            If Not (_Taxsystem Is Nothing) Then
                If Not reload Then
                    If _Taxsystem IsNot Nothing Then
                        If _Taxsystem.__primarykey = _taxsystemno Then
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            End If
            ' Either call's result replaces the cache.
            If cached Then
                _Taxsystem = db.LoadCached(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
            Else
                _Taxsystem = db.Load(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
            End If
            Exit Sub
        End Sub

        ''' <summary>
        ''' Sets the related row and its key together. It bypasses PropertyModify, the
        ''' zero-to-Nothing rule and the existence check of the taxsystemno setter, and the
        ''' notification it raises is for taxsystemno.
        ''' </summary>
        Public Sub setTaxsystem(ByVal ob As Global.melredor.Common.C_Tax_System)
            Dim haschanged As Boolean
            ' Taxsystem is read only when the cache is filled, so this never triggers a load; at
            ' this stage a different object instance counts as a change.
            If isloadedTaxsystem() Then
                If Not Taxsystem Is ob Then haschanged = True Else haschanged = False
            Else
                haschanged = True
            End If

            _Taxsystem = ob
            ' Clearing empties the key and keeps the result of the first check, so clearing when
            ' nothing was loaded always notifies, and clearing a loaded row notifies because
            ' Nothing differs from it.
            If ob Is Nothing Then
                _taxsystemno = Nothing
            Else
                ' With a row passed in, the key decides: a new key is stored and notifies, while
                ' an equal key suppresses the notification even for a different instance, so a
                ' fresh copy of row 3 replacing the cached row 3 swaps the object silently.
                If (_taxsystemno Is Nothing) OrElse (ob.__primarykey <> _taxsystemno) Then
                    _taxsystemno = Convert.ToInt32(ob.__primarykey)
                    haschanged = True
                Else
                    haschanged = False
                End If
            End If

            If haschanged Then
                PropertyHasChanged("taxsystemno")
            End If
        End Sub

        Private _is_levy As Boolean

        '''<summary>
        '''<para>SpecifieD if VATTABLE is a LEVY to be used with TAX_CLASSIFIER (Tollavgift)</para>
        '''</summary>
        '''<remarks>C_VATTABLE.IS_LEVY: SpecifieD if VATTABLE is a LEVY to be used with TAX_CLASSIFIER (Tollavgift)</remarks>
        <DataMember()> _
        Overridable Property is_levy() As Boolean
            Get
                Return _is_levy
            End Get
            Set(ByVal value As Boolean)
                Dim haschanged As Boolean = False

                value = PropertyModify("is_levy", value)

                If _is_levy <> value Then haschanged = True
                If haschanged Then
                    _is_levy = value
                    PropertyHasChanged("is_levy")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Name-to-type map handed to DDbase.SanitizeDictionary for checking incoming dictionaries;
        ''' it lists the eleven columns plus the navigation name Taxsystem, mapped to the same
        ''' nullable integer type as taxsystemno.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(11)
            dict("vatno") = GetType(Integer)
            dict("description") = GetType(String)
            dict("fixed") = GetType(Boolean)
            dict("identification") = GetType(String)
            dict("nota") = GetType(String)
            dict("ouaccessno") = GetType(Integer)
            dict("rate") = GetType(Decimal)
            dict("rate_per") = GetType(Decimal)
            dict("vatkode") = GetType(String)
            dict("taxsystemno") = GetType(Nullable(Of Integer))
            dict("Taxsystem") = GetType(Nullable(Of Integer))
            dict("is_levy") = GetType(Boolean)
            Return dict
        End Function

        ''' <summary>
        ''' Shared helper that runs DDbase.SanitizeDictionary with this entity's field map; what
        ''' gets dropped or converted is decided there.
        ''' </summary>
        Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Bulk load straight into the backing fields: no truncation, clamping, PropertyModify,
        ''' foreign-key check or change notification runs, and the Taxsystem cache is left as it is.
        ''' Keys absent from the dictionary leave their field unchanged.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' Sanitizing is opt-in; without it, each value must already convert to its field's
            ' type.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("vatno", val) Then
                ' DBNull maps to Nothing, which for value-type fields means their default, so a
                ' null vatno, ouaccessno or rate becomes 0 and a null fixed or is_levy becomes
                ' False.
                If val Is Convert.DBNull Then
                    _vatno = Nothing
                Else
                    ' These assignments rely on implicit late-bound conversion from Object, so a
                    ' value that cannot convert, such as non-numeric text for vatno, throws an
                    ' InvalidCastException here and leaves the later fields unset.
                    _vatno = val
                End If
            End If
            If dict.TryGetValue("description", val) Then
                If val Is Convert.DBNull Then
                    _description = Nothing
                Else
                    _description = val
                End If
            End If
            If dict.TryGetValue("fixed", val) Then
                If val Is Convert.DBNull Then
                    _fixed = Nothing
                Else
                    _fixed = val
                End If
            End If
            If dict.TryGetValue("identification", val) Then
                If val Is Convert.DBNull Then
                    _identification = Nothing
                Else
                    _identification = val
                End If
            End If
            If dict.TryGetValue("nota", val) Then
                If val Is Convert.DBNull Then
                    _nota = Nothing
                Else
                    _nota = val
                End If
            End If
            If dict.TryGetValue("ouaccessno", val) Then
                If val Is Convert.DBNull Then
                    _ouaccessno = Nothing
                Else
                    _ouaccessno = val
                End If
            End If
            If dict.TryGetValue("rate", val) Then
                If val Is Convert.DBNull Then
                    _rate = Nothing
                Else
                    _rate = val
                End If
            End If
            If dict.TryGetValue("rate_per", val) Then
                If val Is Convert.DBNull Then
                    _rate_per = Nothing
                Else
                    _rate_per = val
                End If
            End If
            If dict.TryGetValue("vatkode", val) Then
                If val Is Convert.DBNull Then
                    _vatkode = Nothing
                Else
                    _vatkode = val
                End If
            End If
            ' A key of 0 arriving here is stored as 0, because the setter's zero-to-Nothing rule
            ' is not applied.
            If dict.TryGetValue("taxsystemno", val) Then
                If val Is Convert.DBNull Then
                    _taxsystemno = Nothing
                Else
                    _taxsystemno = val
                End If
            End If
            If dict.TryGetValue("is_levy", val) Then
                If val Is Convert.DBNull Then
                    _is_levy = Nothing
                Else
                    _is_levy = val
                End If
            End If
        End Sub

        ''' <summary>
        ''' Exports the eleven stored columns but not the cached Taxsystem row; unset strings and an
        ''' empty taxsystemno appear as Nothing rather than DBNull, and feeding the result back to
        ''' _FromDictionary restores the same field values.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(11)
            dict("vatno") = _vatno
            dict("description") = _description
            dict("fixed") = _fixed
            dict("identification") = _identification
            dict("nota") = _nota
            dict("ouaccessno") = _ouaccessno
            dict("rate") = _rate
            dict("rate_per") = _rate_per
            dict("vatkode") = _vatkode
            dict("taxsystemno") = _taxsystemno
            dict("is_levy") = _is_levy
            Return dict
        End Function

        ''' <summary>
        ''' Reads one row, using colidx to find each column's ordinal; columns missing from colidx
        ''' are skipped and keep their current value, and each non-null value is read with the typed
        ''' getter that matches its field.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("vatno", idx) Then
                ' SQL NULL becomes the field's default, as in _FromDictionary.
                If reader.IsDBNull(idx) Then
                    _vatno = Nothing
                Else
                    _vatno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("fixed", idx) Then
                If reader.IsDBNull(idx) Then
                    _fixed = Nothing
                Else
                    _fixed = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("identification", idx) Then
                If reader.IsDBNull(idx) Then
                    _identification = Nothing
                Else
                    _identification = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("nota", idx) Then
                If reader.IsDBNull(idx) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("ouaccessno", idx) Then
                If reader.IsDBNull(idx) Then
                    _ouaccessno = Nothing
                Else
                    _ouaccessno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("rate", idx) Then
                If reader.IsDBNull(idx) Then
                    _rate = Nothing
                Else
                    ' Only the upper bound is applied when reading from the database; no lower
                    ' clamp and no loading check are used here.
                    _rate = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(8, 4))
                End If
            End If
            If colidx.TryGetValue("rate_per", idx) Then
                If reader.IsDBNull(idx) Then
                    _rate_per = Nothing
                Else
                    _rate_per = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(8, 4))
                End If
            End If
            If colidx.TryGetValue("vatkode", idx) Then
                If reader.IsDBNull(idx) Then
                    _vatkode = Nothing
                Else
                    _vatkode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("taxsystemno", idx) Then
                If reader.IsDBNull(idx) Then
                    _taxsystemno = Nothing
                Else
                    ' The database value is stored as read, so a stored 0 stays 0 and the
                    ' Taxsystem cache is not cleared.
                    _taxsystemno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("is_levy", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_levy = Nothing
                Else
                    _is_levy = reader.GetBoolean(idx)
                End If
            End If
        End Sub
    End Class
End Namespace
