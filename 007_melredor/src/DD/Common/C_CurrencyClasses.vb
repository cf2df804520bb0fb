' Holds one row of the C_CURRENCY table as twelve typed fields on top of DDbase, with currencyno
' as the key behind the generic primary-key members. The setters are the guarded path. They cut
' text to its column width and clamp the two Decimal fields to the precision-12, scale-2 range
' unless the attached _ddx is loading. They pass every value through PropertyModify and call
' PropertyHasChanged only on an actual change. _FromDictionary and _FromSQLReader are the raw
' path: they fill the backing fields directly without those hooks. _ToDictionary emits the twelve
' keys that _Fields declares, so its output can be loaded back.
Imports melredor.DD
Imports System.ComponentModel.DataAnnotations
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports melredor.Component
Imports System.ComponentModel
Imports melredor.utility
Imports melredor.DD.Entity
Namespace DD.Common
'// Add class C_Currency
<Serializable()>
<DataContract()>
Public Class C_Currency
    Inherits DDbase

    ''' <summary>
    ''' Kept out of data-contract serialization, as are the key and key-column members, so only the
    ''' DataMember columns are serialized.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "C_CURRENCY"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return currencyno
        End Get
        Set(value As Object)
            ' Assigns through the currencyno property with a conversion from Object, so a key set
            ' here is subject to PropertyModify and change notification.
            currencyno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "currencyno"
        End Get
    End Property

    ''' <summary>
    ''' Has no DataMember attribute, so the class's DataContract leaves it out. It is the key as
    ''' text: a key of 7 gives "7".
    ''' </summary>
    Public ReadOnly Property currencyno_NiceID As String
        Get
            Return currencyno.ToString()
        End Get
    End Property

    Private _currencyno As Int32
    <DataMember()>
    Public Overridable Property currencyno() As Int32
        Get
            Return _currencyno
        End Get
        Set(ByVal Value As Int32)
            Dim _mod As Boolean = False
            ' The comparison uses whatever PropertyModify returns, not the value the caller
            ' passed.
            Value = PropertyModify("currencyno", Value)

            If _currencyno <> Value Then _mod = True
            If _mod Then
                _currencyno = Value
                PropertyHasChanged("currencyno")
            End If

        End Set
    End Property
    Private _decimalplaces As Int32
    <DataMember()>
    Public Overridable Property decimalplaces() As Int32
        Get
            Return _decimalplaces
        End Get
        Set(ByVal Value As Int32)
            Dim _mod As Boolean = False
            ' No range check, so a negative or very large count is stored as given.
            Value = PropertyModify("decimalplaces", Value)

            If _decimalplaces <> Value Then _mod = True
            If _mod Then
                _decimalplaces = Value
                PropertyHasChanged("decimalplaces")
            End If

        End Set
    End Property
    Private _decimalseparator As String
    <DataMember()>
    Public Overridable Property decimalseparator() As String
        Get
            Return _decimalseparator
        End Get
        Set(ByVal Value As String)
            Dim _mod As Boolean = False
            ' Keeps at most one character, so ",." becomes ",". Cutting a value always marks it as
            ' modified, even when "," was already stored.
            If Not Value Is Nothing AndAlso Value.Length > 1 Then
                Value = Value.Substring(0, 1)
                _mod = True
            End If
            Value = PropertyModify("decimalseparator", Value)

            If Value Is Nothing Then
                If Not _decimalseparator Is Nothing Then _mod = True
            Else
                ' Ordinal, case-sensitive comparison. Nothing and an empty string count as
                ' different.
                If Not Value.Equals(_decimalseparator) Then _mod = True
            End If
            If _mod Then
                _decimalseparator = Value
                PropertyHasChanged("decimalseparator")
            End If

        End Set
    End Property
    Private _glaccno As Int32
    <DataMember()>
    Public Overridable Property glaccno() As Int32
        Get
            Return _glaccno
        End Get
        Set(ByVal Value As Int32)
            Dim _mod As Boolean = False
            Value = PropertyModify("glaccno", Value)

            If _glaccno <> Value Then _mod = True
            If _mod Then
                _glaccno = Value
                PropertyHasChanged("glaccno")
            End If

        End Set
    End Property
    Private _homecurrencyno As Int32
    <DataMember()>
    Public Overridable Property homecurrencyno() As Int32
        Get
            Return _homecurrencyno
        End Get
        Set(ByVal Value As Int32)
            Dim _mod As Boolean = False
            Value = PropertyModify("homecurrencyno", Value)

            If _homecurrencyno <> Value Then _mod = True
            If _mod Then
                _homecurrencyno = Value
                PropertyHasChanged("homecurrencyno")
            End If

        End Set
    End Property
    Private _symbol_ As String
    <DataMember()>
    Public Overridable Property symbol_() As String
        Get
            Return _symbol_
        End Get
        Set(ByVal Value As String)
            Dim _mod As Boolean = False
            ' symbol_ keeps at most six characters. As with the other text columns, cutting alone
            ' raises PropertyHasChanged.
            If Not Value Is Nothing AndAlso Value.Length > 6 Then
                Value = Value.Substring(0, 6)
                _mod = True
            End If
            Value = PropertyModify("symbol_", Value)

            If Value Is Nothing Then
                If Not _symbol_ Is Nothing Then _mod = True
            Else
                If Not Value.Equals(_symbol_) Then _mod = True
            End If
            If _mod Then
                _symbol_ = Value
                PropertyHasChanged("symbol_")
            End If

        End Set
    End Property
    Private _thousandseperator As String
    <DataMember()>
    Public Overridable Property thousandseperator() As String
        Get
            Return _thousandseperator
        End Get
        Set(ByVal Value As String)
            Dim _mod As Boolean = False
            ' One character at most, with the same change rules as decimalseparator.
            If Not Value Is Nothing AndAlso Value.Length > 1 Then
                Value = Value.Substring(0, 1)
                _mod = True
            End If
            Value = PropertyModify("thousandseperator", Value)

            If Value Is Nothing Then
                If Not _thousandseperator Is Nothing Then _mod = True
            Else
                If Not Value.Equals(_thousandseperator) Then _mod = True
            End If
            If _mod Then
                _thousandseperator = Value
                PropertyHasChanged("thousandseperator")
            End If

        End Set
    End Property
    Private _description As String
    <DataMember()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            Dim _mod As Boolean = False
            ' Cut to 255 characters before PropertyModify sees the value. PropertyModify's own
            ' result is not cut again.
            If Not Value Is Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                _mod = True
            End If
            Value = PropertyModify("description", Value)

            If Value Is Nothing Then
                If Not _description Is Nothing Then _mod = True
            Else
                If Not Value.Equals(_description) Then _mod = True
            End If
            If _mod Then
                _description = Value
                PropertyHasChanged("description")
            End If

        End Set
    End Property
    Private _iso_currency_code As String
    <DataMember()>
    Public Overridable Property iso_currency_code() As String
        Get
            Return _iso_currency_code
        End Get
        Set(ByVal Value As String)
            Dim _mod As Boolean = False
            ' Keeps at most three characters, so "EURO" is stored as "EUR" and flagged as
            ' modified.
            If Not Value Is Nothing AndAlso Value.Length > 3 Then
                Value = Value.Substring(0, 3)
                _mod = True
            End If
            Value = PropertyModify("iso_currency_code", Value)

            If Value Is Nothing Then
                If Not _iso_currency_code Is Nothing Then _mod = True
            Else
                If Not Value.Equals(_iso_currency_code) Then _mod = True
            End If
            If _mod Then
                _iso_currency_code = Value
                PropertyHasChanged("iso_currency_code")
            End If

        End Set
    End Property
    Private _base_roe As Decimal
    <DataMember()>
    Public Overridable Property base_roe() As Decimal
        Get
            Return _base_roe
        End Get
        Set(ByVal Value As Decimal)

            Dim _mod As Boolean = False
            ' The limits come from MaxValuePrecisionScale and MinValuePrecisionScale for precision
            ' 12, scale 2. Normally an out-of-range value is replaced by the limit it passed. When
            ' _ddx exists and its _loading flag is set, the value is kept as given.
            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(12, 2)
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(12, 2)
            End If
            Value = PropertyModify("base_roe", Value)

            ' Decimal equality is numeric, so 1.5 and 1.50 are equal and assigning the same amount
            ' with a different scale raises no change.
            If Not _base_roe = Value Then _mod = True
            If _mod Then
                _base_roe = Value
                PropertyHasChanged("base_roe")
            End If

        End Set
    End Property
    Private _base_roe_inverse As Decimal
    <DataMember()>
    Public Overridable Property base_roe_inverse() As Decimal
        Get
            Return _base_roe_inverse
        End Get
        Set(ByVal Value As Decimal)

            Dim _mod As Boolean = False
            ' Same clamping rule and loading exception as base_roe, checked before PropertyModify.
            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(12, 2)
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(12, 2)
            End If
            Value = PropertyModify("base_roe_inverse", Value)

            If Not _base_roe_inverse = Value Then _mod = True
            If _mod Then
                _base_roe_inverse = Value
                PropertyHasChanged("base_roe_inverse")
            End If

        End Set
    End Property
    Private _is_active As Boolean
    <DataMember()>
    Public Overridable Property is_active() As Boolean
        Get
            Return _is_active
        End Get
        Set(ByVal Value As Boolean)
            Dim _mod As Boolean = False
            Value = PropertyModify("is_active", Value)

            If _is_active <> Value Then _mod = True
            If _mod Then
                _is_active = Value
                PropertyHasChanged("is_active")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Declares the twelve column names and their CLR types for DDbase.SanitizeDictionary. The keys
    ''' match those read by _FromDictionary and written by _ToDictionary, and a new dictionary is
    ''' built on each call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(12)
        d("currencyno") = GetType(Int32)
        d("decimalplaces") = GetType(Int32)
        d("decimalseparator") = GetType(String)
        d("glaccno") = GetType(Int32)
        d("homecurrencyno") = GetType(Int32)
        d("symbol_") = GetType(String)
        d("thousandseperator") = GetType(String)
        d("description") = GetType(String)
        d("iso_currency_code") = GetType(String)
        d("base_roe") = GetType(Decimal)
        d("base_roe_inverse") = GetType(Decimal)
        d("is_active") = GetType(Boolean)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' DirectCast throws InvalidCastException unless the base helper returns a Dictionary(Of
        ' String, Object).
        Return DirectCast(DDbase.SanitizeDictionary(_Fields(), dict), Dictionary(Of String, Object))
    End Function


    ''' <summary>
    ''' Writes backing fields directly, so no truncation, clamping, PropertyModify or
    ''' PropertyHasChanged takes place. A key missing from dict leaves its field unchanged. DBNull
    ''' gives 0 for Int32, Nothing for String, 0D for Decimal and False for Boolean.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If (sanitize) Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim o As Object = Nothing
        If (dict.TryGetValue("currencyno", o)) Then
            If (o Is DBNull.Value) Then
                _currencyno = CType(0, Int32)
            Else
                ' CType converts by VB rules, so a numeric string such as "3" becomes 3, and a
                ' value that cannot convert throws.
                _currencyno = CType(o, Int32)
            End If
        End If
        If (dict.TryGetValue("decimalplaces", o)) Then
            If (o Is DBNull.Value) Then
                _decimalplaces = CType(0, Int32)
            Else
                _decimalplaces = CType(o, Int32)
            End If
        End If
        If (dict.TryGetValue("decimalseparator", o)) Then
            If (o Is DBNull.Value) Then
                _decimalseparator = CType(Nothing, String)
            Else
                _decimalseparator = CType(o, String)
            End If
        End If
        If (dict.TryGetValue("glaccno", o)) Then
            If (o Is DBNull.Value) Then
                _glaccno = CType(0, Int32)
            Else
                _glaccno = CType(o, Int32)
            End If
        End If
        If (dict.TryGetValue("homecurrencyno", o)) Then
            If (o Is DBNull.Value) Then
                _homecurrencyno = CType(0, Int32)
            Else
                _homecurrencyno = CType(o, Int32)
            End If
        End If
        If (dict.TryGetValue("symbol_", o)) Then
            If (o Is DBNull.Value) Then
                _symbol_ = CType(Nothing, String)
            Else
                _symbol_ = CType(o, String)
            End If
        End If
        If (dict.TryGetValue("thousandseperator", o)) Then
            If (o Is DBNull.Value) Then
                _thousandseperator = CType(Nothing, String)
            Else
                _thousandseperator = CType(o, String)
            End If
        End If
        If (dict.TryGetValue("description", o)) Then
            If (o Is DBNull.Value) Then
                _description = CType(Nothing, String)
            Else
                _description = CType(o, String)
            End If
        End If
        If (dict.TryGetValue("iso_currency_code", o)) Then
            If (o Is DBNull.Value) Then
                _iso_currency_code = CType(Nothing, String)
            Else
                _iso_currency_code = CType(o, String)
            End If
        End If
        If (dict.TryGetValue("base_roe", o)) Then
            If (o Is DBNull.Value) Then
                _base_roe = CType(Nothing, Decimal)
            Else
                ' Unlike the setter, no range clamp is applied here; any value convertible to
                ' Decimal is stored as is.
                _base_roe = CType(o, Decimal)
            End If
        End If
        If (dict.TryGetValue("base_roe_inverse", o)) Then
            If (o Is DBNull.Value) Then
                _base_roe_inverse = CType(Nothing, Decimal)
            Else
                _base_roe_inverse = CType(o, Decimal)
            End If
        End If
        If (dict.TryGetValue("is_active", o)) Then
            If (o Is DBNull.Value) Then
                ' CType(0, Boolean) yields False, so a DBNull flag reads as inactive.
                _is_active = CType(0, Boolean)
            Else
                _is_active = CType(o, Boolean)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Values are boxed as stored. Text that is Nothing stays Nothing rather than becoming
    ''' DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(12)
        d("currencyno") = _currencyno
        d("decimalplaces") = _decimalplaces
        d("decimalseparator") = _decimalseparator
        d("glaccno") = _glaccno
        d("homecurrencyno") = _homecurrencyno
        d("symbol_") = _symbol_
        d("thousandseperator") = _thousandseperator
        d("description") = _description
        d("iso_currency_code") = _iso_currency_code
        d("base_roe") = _base_roe
        d("base_roe_inverse") = _base_roe_inverse
        d("is_active") = _is_active
        Return d
    End Function


    ''' <summary>
    ''' colidx maps column names to reader ordinals. Columns absent from it are skipped and keep
    ''' their current values. Each Get call expects the column to already hold the matching type.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = Nothing
        If (colidx.TryGetValue("currencyno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _currencyno = CType(0, Int32)
            Else
                _currencyno = reader.GetInt32(idx)
            End If
        End If
        If (colidx.TryGetValue("decimalplaces", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _decimalplaces = CType(0, Int32)
            Else
                _decimalplaces = reader.GetInt32(idx)
            End If
        End If
        If (colidx.TryGetValue("decimalseparator", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _decimalseparator = CType(Nothing, String)
            Else
                _decimalseparator = reader.GetString(idx)
            End If
        End If
        If (colidx.TryGetValue("glaccno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _glaccno = CType(0, Int32)
            Else
                _glaccno = reader.GetInt32(idx)
            End If
        End If
        If (colidx.TryGetValue("homecurrencyno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _homecurrencyno = CType(0, Int32)
            Else
                _homecurrencyno = reader.GetInt32(idx)
            End If
        End If
        If (colidx.TryGetValue("symbol_", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _symbol_ = CType(Nothing, String)
            Else
                _symbol_ = reader.GetString(idx)
            End If
        End If
        If (colidx.TryGetValue("thousandseperator", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _thousandseperator = CType(Nothing, String)
            Else
                _thousandseperator = reader.GetString(idx)
            End If
        End If
        If (colidx.TryGetValue("description", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _description = CType(Nothing, String)
            Else
                _description = reader.GetString(idx)
            End If
        End If
        If (colidx.TryGetValue("iso_currency_code", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _iso_currency_code = CType(Nothing, String)
            Else
                _iso_currency_code = reader.GetString(idx)
            End If
        End If
        If (colidx.TryGetValue("base_roe", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _base_roe = CType(Nothing, Decimal)
            Else
                ' Math.Min caps the value only from above, at the same precision-12, scale-2
                ' maximum the setter uses. A value below the minimum is stored as read. The cap
                ' applies whatever the loading state of _ddx.
                _base_roe = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(10+2, 2))
            End If
        End If
        If (colidx.TryGetValue("base_roe_inverse", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _base_roe_inverse = CType(Nothing, Decimal)
            Else
                ' Same upper-only cap as base_roe.
                _base_roe_inverse = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(10+2, 2))
            End If
        End If
        If (colidx.TryGetValue("is_active", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _is_active = CType(0, Boolean)
            Else
                ' DBNull is handled above, so GetBoolean only sees a non-null column.
                _is_active = reader.GetBoolean(idx)
            End If
        End If
    End Sub

End Class
End Namespace
