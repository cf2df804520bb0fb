' Maps one STOCK_STATUS row between a data reader, a name-keyed dictionary and change-tracked
' public properties. Property setters pass each value through the base class's PropertyModify and
' call PropertyHasChanged when the stored value changes. _FromDictionary and _FromSQLReader write
' the backing fields directly, so loading a row raises no change calls. _Fields, _FromDictionary,
' _ToDictionary and the colidx lookups all use the same five key names, so renaming a column means
' changing each of them together.
Imports System.Runtime.Serialization

Namespace DD.Stock
''' <summary>
''' One row of STOCK_STATUS with a name and three shop texts. All four text fields follow the same
''' rules: at most 255 characters, ordinal comparison, and a change event only on a real change.
''' </summary>
<Serializable()> _
<DataContract()> _
    Public Class Stock_Status
        Inherits DDbase

        ''' <summary>
        ''' Backing fields that the loaders write directly. A new object starts with key 0 and all
        ''' four texts as Nothing.
        ''' </summary>
        Private _stockstatusno As Integer
        Private _name As String
        Private _webshop_instock_description As String
        Private _webshop_backorder_description As String
        Private _webshop_supplierhasstock_descr As String

        ''' <summary>
        ''' IgnoreDataMember keeps these mapping properties out of data contract serialization, so
        ''' only the five DataMember properties are serialized.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "STOCK_STATUS"
            End Get
        End Property

        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                ' Reads through the overridable property rather than the field, so a subclass
                ' override of stockstatusno is what this returns.
                Return stockstatusno
            End Get
            Set(value As Object)
                ' Goes through the stockstatusno setter, so setting the key here is change
                ' tracked. CInt throws if the value cannot be converted.
                stockstatusno = CInt(value)
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                ' Must match the "stockstatusno" key used in _Fields, _ToDictionary and the column
                ' lookup in _FromSQLReader.
                Return "stockstatusno"
            End Get
        End Property

        ''' <summary>
        ''' Always returns text, "0" for a zero key.
        ''' </summary>
        Public ReadOnly Property stockstatusno_NiceID As String
            Get
                ' The key is a non-nullable Integer, so an unsaved object and a row loaded with a
                ' NULL key both show "0".
                Return stockstatusno.ToString()
            End Get
        End Property

        <DataMember()> _
        Public Overridable Property stockstatusno As Integer
            Get
                Return _stockstatusno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                ' The number PropertyModify returns replaces the input for both the comparison and
                ' the store. For example, if it returned 7 for an input of 5 while 7 is already
                ' stored, nothing is written and no change is signalled.
                value = PropertyModify("stockstatusno", value)
                ' Unlike the text setters, the key has no cut step, so equality alone decides.
                ' Setting the same number twice signals only once.
                If _stockstatusno <> value Then
                    changed = True
                End If
                If changed Then
                    _stockstatusno = value
                    PropertyHasChanged("stockstatusno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property name As String
            Get
                Return _name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Longer text keeps its first 255 characters, e.g. 300 characters become 255. The
                ' cut always counts as a change, even when the result equals the stored text.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                ' PropertyModify sees the already cut text, and its result is stored without a
                ' further length check.
                value = PropertyModify("name", value)
                ' Nothing over Nothing is no change, while Nothing over "A" is one. Either way the
                ' test runs on the text PropertyModify returned.
                If value Is Nothing Then
                    If _name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_name) Then
                    changed = True
                End If
                ' The field is written before PropertyHasChanged is called, so code run from that
                ' call reads the new value through the getter.
                If changed Then
                    _name = value
                    PropertyHasChanged("name")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property webshop_instock_description As String
            Get
                Return _webshop_instock_description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Same 255 character cut and change rule as name.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                ' As with name, the cut happens first, so changed may already be True before
                ' PropertyModify runs.
                value = PropertyModify("webshop_instock_description", value)
                If value Is Nothing Then
                    If _webshop_instock_description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_webshop_instock_description) Then
                    changed = True
                End If
                If changed Then
                    _webshop_instock_description = value
                    PropertyHasChanged("webshop_instock_description")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property webshop_backorder_description As String
            Get
                Return _webshop_backorder_description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Same 255 character cut and change rule as name.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                ' PropertyModify gets the cut text here too, and whatever it returns is stored
                ' without another length check.
                value = PropertyModify("webshop_backorder_description", value)
                If value Is Nothing Then
                    If _webshop_backorder_description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_webshop_backorder_description) Then
                    changed = True
                End If
                If changed Then
                    _webshop_backorder_description = value
                    PropertyHasChanged("webshop_backorder_description")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property webshop_supplierhasstock_descr As String
            Get
                Return _webshop_supplierhasstock_descr
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Same 255 character cut and change rule as name.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                ' The key string passed here and to PropertyHasChanged must stay identical to the
                ' property name and the dictionary key.
                value = PropertyModify("webshop_supplierhasstock_descr", value)
                If value Is Nothing Then
                    If _webshop_supplierhasstock_descr IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_webshop_supplierhasstock_descr) Then
                    changed = True
                End If
                If changed Then
                    _webshop_supplierhasstock_descr = value
                    PropertyHasChanged("webshop_supplierhasstock_descr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Builds a new dictionary on each call, so a caller that edits the result does not affect
        ''' later calls.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Keys and types used by the sanitizer. The names must match those read in
            ' _FromDictionary.
            Dim fields As New Dictionary(Of String, Type)(5)
            fields("stockstatusno") = GetType(Integer)
            fields("name") = GetType(String)
            fields("webshop_instock_description") = GetType(String)
            fields("webshop_backorder_description") = GetType(String)
            fields("webshop_supplierhasstock_descr") = GetType(String)
            Return fields
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Passes the field map and the input straight to the shared base routine and returns
            ' its result unchanged.
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Missing keys leave their fields unchanged. DBNull becomes 0 for the key and Nothing for
        ''' text. Values are stored as given, with no 255 character cut and no change events.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then
                ' The sanitized dictionary replaces the input before any lookup, so every read
                ' below sees only what sanitizing returned.
                dict = _SanitizeDictionary(dict)
            End If
            ' One slot is reused for all lookups. TryGetValue overwrites it each time, and it is
            ' read only after a successful lookup.
            Dim fieldValue As Object = Nothing
            If dict.TryGetValue("stockstatusno", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    _stockstatusno = 0
                Else
                    ' CInt converts by Visual Basic rules. "12" gives 12, 12.5 rounds to even and
                    ' gives 12, Nothing gives 0, and text such as "abc" throws.
                    _stockstatusno = CInt(fieldValue)
                End If
            End If
            If dict.TryGetValue("name", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    _name = Nothing
                Else
                    ' CStr converts non-text values, so an Integer 5 stored under a text key
                    ' becomes "5". Nothing stays Nothing.
                    _name = CStr(fieldValue)
                End If
            End If
            If dict.TryGetValue("webshop_instock_description", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    _webshop_instock_description = Nothing
                Else
                    _webshop_instock_description = CStr(fieldValue)
                End If
            End If
            If dict.TryGetValue("webshop_backorder_description", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    _webshop_backorder_description = Nothing
                Else
                    _webshop_backorder_description = CStr(fieldValue)
                End If
            End If
            If dict.TryGetValue("webshop_supplierhasstock_descr", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    _webshop_supplierhasstock_descr = Nothing
                Else
                    _webshop_supplierhasstock_descr = CStr(fieldValue)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Uses the same keys _FromDictionary reads, so the result can be fed back.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Reads the fields rather than the properties, so subclass overrides of the properties
            ' are not consulted here.
            Dim dict As New Dictionary(Of String, Object)(5)
            dict("stockstatusno") = _stockstatusno
            ' Absent text is written as Nothing, not DBNull. _FromDictionary reads it back through
            ' CStr, which also gives Nothing, so the two calls round-trip.
            dict("name") = _name
            dict("webshop_instock_description") = _webshop_instock_description
            dict("webshop_backorder_description") = _webshop_backorder_description
            dict("webshop_supplierhasstock_descr") = _webshop_supplierhasstock_descr
            Return dict
        End Function

        ''' <summary>
        ''' Only columns present in colidx are read. Fields are written directly, with no length
        ''' check and no change events.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            ' A column missing from colidx leaves its field as it was, so a narrower SELECT keeps
            ' values loaded earlier.
            If colidx.TryGetValue("stockstatusno", idx) Then
                If reader.IsDBNull(idx) Then
                    ' A NULL key is read as 0.
                    _stockstatusno = 0
                Else
                    ' Reads the typed value directly, with none of the CInt conversion that
                    ' _FromDictionary applies.
                    _stockstatusno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("name", idx) Then
                If reader.IsDBNull(idx) Then
                    _name = Nothing
                Else
                    ' The text is taken as the reader returns it, so values longer than 255
                    ' characters are kept whole until a setter is used.
                    _name = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("webshop_instock_description", idx) Then
                If reader.IsDBNull(idx) Then
                    _webshop_instock_description = Nothing
                Else
                    _webshop_instock_description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("webshop_backorder_description", idx) Then
                If reader.IsDBNull(idx) Then
                    _webshop_backorder_description = Nothing
                Else
                    _webshop_backorder_description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("webshop_supplierhasstock_descr", idx) Then
                If reader.IsDBNull(idx) Then
                    _webshop_supplierhasstock_descr = Nothing
                Else
                    _webshop_supplierhasstock_descr = reader.GetString(idx)
                End If
            End If
        End Sub

    End Class
End Namespace
