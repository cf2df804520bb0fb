' Maps one row of the INV_GIFT_VOUCHER table to an object that holds its nine column values in
' private fields, exposed through DataMember properties. Each property setter passes the new value
' through PropertyModify and calls PropertyHasChanged only when the stored value differs. Before
' that, the setters trim voucherno and clamp balance. _FromDictionary and _FromSQLReader load the
' other way: they write the backing fields directly, skipping those hooks and most bounds.
' _ToDictionary returns the fields under the same column names, and _Fields supplies the
' column-to-type map used when an incoming dictionary is sanitized.
Imports System.Runtime.Serialization
Imports System.Text
Imports melredor.sharedfunctions.convert
Imports FirebirdSql.Data.FirebirdClient
Imports System.ComponentModel
Imports melredor.sharedfunctions.rest

Namespace DD.Invoice

''' <summary>
''' Only members marked DataMember take part in data-contract serialization, which here means the
''' nine column properties; the table and key helpers and giftvoucherno_NiceID stay out.
''' </summary>
<Serializable()> <DataContract()> _
Public Class Inv_Gift_Voucher : Inherits DDbase




#Region " Table & Database Field names "

    ''' <summary>
    ''' Fixed table name shared by every instance; all column names used below belong to this table.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "INV_GIFT_VOUCHER"
        End Get
    End Property


    ''' <summary>
    ''' Gives base-class code untyped access to the key. Assigning goes through the giftvoucherno
    ''' property, so PropertyModify and the change notification still run. CLng rounds fractions to
    ''' even, so 12.5 becomes 12 and 13.5 becomes 14; Nothing becomes 0, and a non-numeric string
    ''' throws.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return giftvoucherno
        End Get
        Set(ByVal value As Object)
            giftvoucherno = CLng(value)
        End Set
    End Property

    ''' <summary>
    ''' Must name the same column as the giftvoucherno key in _Fields, _ToDictionary and the reader
    ''' column map.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "giftvoucherno"
        End Get
    End Property

    ''' <summary>
    ''' For use in dropdown lists
    ''' </summary>
    Public ReadOnly Property giftvoucherno_NiceID As String
        Get
            ' The key as plain text, so 42 gives "42"; it has no DataMember, so it is not part of
            ' the data contract.
            Return Me.giftvoucherno.ToString
        End Get
    End Property

#End Region

#Region " Properties + Member Variables "

    ''' <summary>
    ''' Backing fields, one per column. The three replication Nullables, replication_modified and
    ''' expiry_date can be empty. The Long, Decimal and Boolean fields cannot, so a database NULL
    ''' loaded into them becomes 0, 0 or False.
    ''' </summary>
    Private _replication_autopk As Nullable(Of Long)
    Private _replication_create_serverno As Nullable(Of Int16)
    Private _replication_modify_serverno As Nullable(Of Int16)
    Private _replication_modified As Nullable(Of Date)
    Private _giftvoucherno As Long
    Private _voucherno As String
    Private _balance As Decimal
    Private _is_promotional As Boolean
    Private _expiry_date As Nullable(Of Date)

    <DataMember()> _
    Public Overridable Property replication_autopk() As Nullable(Of Long)
        Get
            Return _replication_autopk
        End Get
        Set(ByVal value As Nullable(Of Long))
            ' This pattern is shared by every Nullable setter. The hook's result, not the caller's
            ' value, is compared and stored. Clearing an already empty field, or assigning an
            ' equal value, leaves the field alone and raises no PropertyHasChanged.
            Dim trg As Boolean = False
            value = CType(Me.PropertyModify("replication_autopk", value), Nullable(Of Long))
            If (value.HasValue = False) Then
                If (Me._replication_autopk.HasValue = True) Then trg = True
            Else
                ' Equals here compares against the stored Nullable, so giving a value to an empty
                ' field always counts as a change.
                If (value.Equals(Me._replication_autopk) = False) Then
                    trg = True
                End If
            End If
            If trg = True Then
                Me._replication_autopk = value
                PropertyHasChanged("replication_autopk")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property replication_create_serverno() As Nullable(Of Int16)
        Get
            Return _replication_create_serverno
        End Get
        Set(ByVal value As Nullable(Of Int16))
            Dim trg As Boolean = False
            value = CType(Me.PropertyModify("replication_create_serverno", value), Nullable(Of Int16))
            If (value.HasValue = False) Then
                If (Me._replication_create_serverno.HasValue = True) Then trg = True
            Else
                If (value.Equals(Me._replication_create_serverno) = False) Then
                    trg = True
                End If
            End If
            If trg = True Then
                Me._replication_create_serverno = value
                PropertyHasChanged("replication_create_serverno")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property replication_modify_serverno() As Nullable(Of Int16)
        Get
            Return _replication_modify_serverno
        End Get
        Set(ByVal value As Nullable(Of Int16))
            Dim trg As Boolean = False
            value = CType(Me.PropertyModify("replication_modify_serverno", value), Nullable(Of Int16))
            If (value.HasValue = False) Then
                If (Me._replication_modify_serverno.HasValue = True) Then trg = True
            Else
                If (value.Equals(Me._replication_modify_serverno) = False) Then
                    trg = True
                End If
            End If
            If trg = True Then
                Me._replication_modify_serverno = value
                PropertyHasChanged("replication_modify_serverno")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property replication_modified() As Nullable(Of Date)
        Get
            Return _replication_modified
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim trg As Boolean = False
            value = CType(Me.PropertyModify("replication_modified", value), Nullable(Of Date))
            If (value.HasValue = False) Then
                If (Me._replication_modified.HasValue = True) Then trg = True
            Else
                ' DateTime equality includes the time of day, so the same date with a different
                ' time counts as a change.
                If (value.Equals(Me._replication_modified) = False) Then
                    trg = True
                End If
            End If
            If trg = True Then
                Me._replication_modified = value
                PropertyHasChanged("replication_modified")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property giftvoucherno() As Long
        Get
            Return _giftvoucherno
        End Get
        Set(ByVal value As Long)
            Dim trg As Boolean = False
            value = CType(Me.PropertyModify("giftvoucherno", value), Long)
            ' Only a different number marks a change; assignments made through __primarykey also
            ' arrive here.
            If Me._giftvoucherno <> value Then
                trg = True
            End If
            If trg = True Then
                Me._giftvoucherno = value
                PropertyHasChanged("giftvoucherno")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property voucherno() As String
        Get
            Return _voucherno
        End Get
        Set(ByVal value As String)
            Dim trg As Boolean = False
            If value IsNot Nothing Then
                ' Truncation happens before PropertyModify sees the value. A 300-character input
                ' keeps its first 255 characters and forces trg, so PropertyHasChanged fires even
                ' when the cut text equals the stored one.
                If value.Length > 255 Then value = value.Substring(0, 255) : trg = True
            End If
            value = CType(Me.PropertyModify("voucherno", value), String)
            ' Nothing and an empty string count as different values, and String.Equals is ordinal
            ' and case-sensitive, so "ab" replacing "AB" is a change.
            If value Is Nothing Then
                If Me._voucherno IsNot Nothing Then trg = True
            Else
                If value.Equals(Me._voucherno) = False Then
                    trg = True
                End If
            End If
            If trg = True Then
                Me._voucherno = value
                PropertyHasChanged("voucherno")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property balance() As Decimal
        Get
            Return _balance
        End Get
        Set(ByVal value As Decimal)
            Dim trg As Boolean = False
            ' A value outside the bounds from Main.MaxValuePrecisionScale and
            ' MinValuePrecisionScale for (12, 2) is pulled to the nearer limit. This is skipped
            ' while _ddx reports loading, so values arriving during a load keep their raw amount.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If Me._ddx Is Nothing OrElse Me._ddx._loading = False Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If Me._ddx Is Nothing OrElse Me._ddx._loading = False Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            ' The clamped value goes to PropertyModify, and whatever it returns is stored without
            ' being clamped again.
            value = CType(Me.PropertyModify("balance", value), Decimal)
            If Me._balance <> value Then
                trg = True
            End If
            If trg = True Then
                Me._balance = value
                PropertyHasChanged("balance")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property is_promotional() As Boolean
        Get
            Return _is_promotional
        End Get
        Set(ByVal value As Boolean)
            Dim trg As Boolean = False
            value = CType(Me.PropertyModify("is_promotional", value), Boolean)
            If Me._is_promotional <> value Then
                trg = True
            End If
            If trg = True Then
                Me._is_promotional = value
                PropertyHasChanged("is_promotional")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property expiry_date() As Nullable(Of Date)
        Get
            Return _expiry_date
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim trg As Boolean = False
            value = CType(Me.PropertyModify("expiry_date", value), Nullable(Of Date))
            If (value.HasValue = False) Then
                If (Me._expiry_date.HasValue = True) Then trg = True
            Else
                If (value.Equals(Me._expiry_date) = False) Then
                    trg = True
                End If
            End If
            If trg = True Then
                Me._expiry_date = value
                PropertyHasChanged("expiry_date")
            End If
        End Set
    End Property


#End Region

#Region " Field Info + Methods "

    ''' <summary>
    ''' Rebuilt on every call, with capacity for the nine columns; the keys must stay in step with
    ''' _FromDictionary, _ToDictionary and the property names.
    ''' </summary>
    Private Shared Shadows Function _Fields() As Dictionary(Of String, System.Type)
        Dim dic As New Dictionary(Of String, System.Type)(9)

        dic("replication_autopk") = GetType(Nullable(Of Long))
        dic("replication_create_serverno") = GetType(Nullable(Of Int16))
        dic("replication_modify_serverno") = GetType(Nullable(Of Int16))
        dic("replication_modified") = GetType(Nullable(Of Date))
        dic("giftvoucherno") = GetType(Long)
        dic("voucherno") = GetType(String)
        dic("balance") = GetType(Decimal)
        dic("is_promotional") = GetType(Boolean)
        dic("expiry_date") = GetType(Nullable(Of Date))
        Return dic
    End Function
    ''' <summary>
    ''' Hands this type's field map to DDbase.SanitizeDictionary; _FromDictionary calls it only when
    ''' sanitize is True.
    ''' </summary>
    Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Loads fields straight from the dictionary and bypasses the setters, so there is no
    ''' PropertyModify, no PropertyHasChanged, and no truncation or clamping. A missing key leaves
    ''' its field as it was. DBNull.Value clears the field, which for value-typed fields means a
    ''' zero value: balance given DBNull becomes 0D.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize = True Then dict = _SanitizeDictionary(dict)

        Dim temp As Object = Nothing
        If dict.TryGetValue("replication_autopk", temp) = True Then
            If temp Is DBNull.Value Then
                _replication_autopk = Nothing
            Else
                ' A plain Nothing entry casts to an empty Nullable, while DBNull.Value is handled
                ' separately above because it cannot be cast.
                Me._replication_autopk = CType(temp, Nullable(Of Long))
            End If
        End If
        If dict.TryGetValue("replication_create_serverno", temp) = True Then
            If temp Is DBNull.Value Then
                _replication_create_serverno = Nothing
            Else
                Me._replication_create_serverno = CType(temp, Nullable(Of Int16))
            End If
        End If
        If dict.TryGetValue("replication_modify_serverno", temp) = True Then
            If temp Is DBNull.Value Then
                _replication_modify_serverno = Nothing
            Else
                Me._replication_modify_serverno = CType(temp, Nullable(Of Int16))
            End If
        End If
        If dict.TryGetValue("replication_modified", temp) = True Then
            If temp Is DBNull.Value Then
                _replication_modified = Nothing
            Else
                Me._replication_modified = CType(temp, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("giftvoucherno", temp) = True Then
            If temp Is DBNull.Value Then
                _giftvoucherno = Nothing
            Else
                ' For the non-Nullable fields, a Nothing entry (as opposed to DBNull) converts to
                ' 0, an empty string or False rather than being rejected.
                Me._giftvoucherno = CLng(temp)
            End If
        End If
        If dict.TryGetValue("voucherno", temp) = True Then
            If temp Is DBNull.Value Then
                _voucherno = Nothing
            Else
                Me._voucherno = CStr(temp)
            End If
        End If
        If dict.TryGetValue("balance", temp) = True Then
            If temp Is DBNull.Value Then
                _balance = Nothing
            Else
                Me._balance = CDec(temp)
            End If
        End If
        If dict.TryGetValue("is_promotional", temp) = True Then
            If temp Is DBNull.Value Then
                _is_promotional = Nothing
            Else
                Me._is_promotional = CBool(temp)
            End If
        End If
        If dict.TryGetValue("expiry_date", temp) = True Then
            If temp Is DBNull.Value Then
                _expiry_date = Nothing
            Else
                Me._expiry_date = CType(temp, Nullable(Of Date))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exposes the raw backing fields under the same nine keys that _FromDictionary reads, so the
    ''' result can be fed straight back in; empty Nullable fields appear as Nothing, not
    ''' DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dic As New Dictionary(Of String, Object)(9)
        dic("replication_autopk") = Me._replication_autopk
        dic("replication_create_serverno") = Me._replication_create_serverno
        dic("replication_modify_serverno") = Me._replication_modify_serverno
        dic("replication_modified") = Me._replication_modified
        dic("giftvoucherno") = Me._giftvoucherno
        dic("voucherno") = Me._voucherno
        dic("balance") = Me._balance
        dic("is_promotional") = Me._is_promotional
        dic("expiry_date") = Me._expiry_date
        Return dic
    End Function

    ''' <summary>
    ''' Fills fields from the reader's current row, using colidx to find each column's ordinal.
    ''' Columns missing from colidx are skipped, so a query selecting only some columns updates only
    ''' those fields. Setters are bypassed here just as in _FromDictionary.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ord As Integer = 0
        If colidx.TryGetValue("replication_autopk", ord) = True Then
            If reader.IsDBNull(ord) = True Then
                _replication_autopk = Nothing
            Else
                _replication_autopk = reader.GetInt64(ord)
            End If
        End If
        If colidx.TryGetValue("replication_create_serverno", ord) = True Then
            If reader.IsDBNull(ord) = True Then
                _replication_create_serverno = Nothing
            Else
                ' The server numbers are read with GetValue and converted through Object rather
                ' than with a typed getter.
                _replication_create_serverno = CType(reader.GetValue(ord), Nullable(Of Int16))
            End If
        End If
        If colidx.TryGetValue("replication_modify_serverno", ord) = True Then
            If reader.IsDBNull(ord) = True Then
                _replication_modify_serverno = Nothing
            Else
                _replication_modify_serverno = CType(reader.GetValue(ord), Nullable(Of Int16))
            End If
        End If
        If colidx.TryGetValue("replication_modified", ord) = True Then
            If reader.IsDBNull(ord) = True Then
                _replication_modified = Nothing
            Else
                _replication_modified = reader.GetDateTime(ord)
            End If
        End If
        If colidx.TryGetValue("giftvoucherno", ord) = True Then
            If reader.IsDBNull(ord) = True Then
                _giftvoucherno = Nothing
            Else
                _giftvoucherno = reader.GetInt64(ord)
            End If
        End If
        If colidx.TryGetValue("voucherno", ord) = True Then
            If reader.IsDBNull(ord) = True Then
                _voucherno = Nothing
            Else
                _voucherno = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("balance", ord) = True Then
            If reader.IsDBNull(ord) = True Then
                _balance = Nothing
            Else
                ' Only the upper limit is applied on load: a stored amount above the (12, 2)
                ' maximum comes back as that maximum, while one below the minimum is kept as read.
                _balance = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("is_promotional", ord) = True Then
            If reader.IsDBNull(ord) = True Then
                _is_promotional = Nothing
            Else
                _is_promotional = reader.GetBoolean(ord)
            End If
        End If
        If colidx.TryGetValue("expiry_date", ord) = True Then
            If reader.IsDBNull(ord) = True Then
                _expiry_date = Nothing
            Else
                ' The full DateTime from the column is kept, including any time of day.
                _expiry_date = reader.GetDateTime(ord)
            End If
        End If
    End Sub

#End Region

End Class


End Namespace
