' Maps one row of the HS_DEL_INVINVOICEDETAILSERIAL table to an object with four columns: an
' integer key, an invoice detail number, a serial text and a nullable modification time. Values
' come in through the property setters, or through _FromDictionary and _FromSQLReader. The setters
' pass each value through PropertyModify and call PropertyHasChanged only when the stored value
' really changes. The two loaders write the backing fields directly and call neither.
' _ToDictionary emits the same four keys that _FromDictionary reads, so a dictionary round-trip
' restores every field.
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace DD.History
    <Serializable()> _
    <DataContract()> _
    Public Class Hs_Del_Invinvoicedetailserial
        Inherits DDbase

        ''' <summary>
        ''' IgnoreDataMember keeps this and the other double-underscore metadata properties out of
        ''' data-contract serialization, so only the four DataMember columns are serialized.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "HS_DEL_INVINVOICEDETAILSERIAL"
            End Get
        End Property

        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                ' The key is the invoicedetailserialno column itself, so reading __primarykey
                ' boxes that Integer.
                Return invoicedetailserialno
            End Get
            Set(ByVal value As Object)
                ' Assigning through the property, not the field, means a key set here gets the
                ' same PropertyModify and change check as a direct set; the Object value is
                ' converted to Integer on assignment.
                invoicedetailserialno = value
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "invoicedetailserialno"
            End Get
        End Property

        Public ReadOnly Property invoicedetailserialno_NiceID() As String
            Get
                ' Plain integer text, e.g. key 42 gives "42".
                Return invoicedetailserialno.ToString
            End Get
        End Property

        Private _invoicedetailserialno As Integer

        Private _inv_invoice_detailno As Integer

        Private _serialno As String

        Private _c_modified As System.Nullable(Of DateTime)


        <DataMember()> _
        Public Overridable Property invoicedetailserialno() As Integer
            Get
                Return _invoicedetailserialno
            End Get
            Set(ByVal value As Integer)
                Dim _dirty = False

                ' PropertyModify runs before the comparison, so whatever it returns is what gets
                ' compared and stored.
                value = PropertyModify("invoicedetailserialno", value)
                If _invoicedetailserialno <> value Then
                    _dirty = True
                End If

                If _dirty Then
                    _invoicedetailserialno = value
                    PropertyHasChanged("invoicedetailserialno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property inv_invoice_detailno() As Integer
            Get
                Return _inv_invoice_detailno
            End Get
            Set(ByVal value As Integer)
                Dim _dirty = False

                value = PropertyModify("inv_invoice_detailno", value)
                If _inv_invoice_detailno <> value Then
                    _dirty = True
                End If

                If _dirty Then
                    _inv_invoice_detailno = value
                    PropertyHasChanged("inv_invoice_detailno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property serialno() As String
            Get
                Return _serialno
            End Get
            Set(ByVal value As String)
                Dim _dirty = False
                ' Strings longer than 255 characters keep only their first 255. Truncation marks
                ' the value dirty by itself, so PropertyHasChanged fires even if the shortened
                ' text equals the current value.
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _dirty = True
                End If

                value = PropertyModify("serialno", value)
                ' Setting Nothing over a non-null value is a change. Setting Nothing over Nothing
                ' is not.
                If value Is Nothing Then
                    If Not _serialno Is Nothing Then
                        _dirty = True
                    End If
                Else
                    ' String.Equals is ordinal and case-sensitive, so "abc" replacing "ABC" counts
                    ' as a change.
                    If Not value.Equals(_serialno) Then
                        _dirty = True
                    End If
                End If

                If _dirty Then
                    _serialno = value
                    PropertyHasChanged("serialno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property c_modified() As System.Nullable(Of DateTime)
            Get
                Return _c_modified
            End Get
            Set(ByVal value As System.Nullable(Of DateTime))
                Dim _dirty = False

                value = PropertyModify("c_modified", value)
                ' Clearing a date that had a value is a change. Equals on the Nullable compares
                ' the contained DateTime, so setting the same instant again does nothing.
                If Not value.HasValue Then
                    If _c_modified.HasValue Then
                        _dirty = True
                    End If
                Else
                    If Not value.Equals(_c_modified) Then
                        _dirty = True
                    End If
                End If

                If _dirty Then
                    _c_modified = value
                    PropertyHasChanged("c_modified")
                End If
            End Set
        End Property

        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Column name to CLR type, used by SanitizeDictionary; the capacity of 4 matches the
            ' four columns.
            Dim fields = New Dictionary(Of String, Type)(4)
            fields("invoicedetailserialno") = GetType(Integer)
            fields("inv_invoice_detailno") = GetType(Integer)
            fields("serialno") = GetType(String)
            fields("c_modified") = GetType(System.Nullable(Of DateTime))

            Return fields
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Without sanitize, values are cast straight from the dictionary, so a wrongly typed value
        ''' such as a String for an Integer key can make CType throw. Keys missing from dict leave
        ''' their fields untouched.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If

            Dim o As Object = Nothing

            If dict.TryGetValue("invoicedetailserialno", o) Then
                ' DBNull becomes the type's default value: 0 for the Integer columns, Nothing for
                ' serialno, and an empty Nullable for c_modified.
                If o Is System.DBNull.Value Then
                    _invoicedetailserialno = CType(Nothing, Integer)
                Else
                    _invoicedetailserialno = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("inv_invoice_detailno", o) Then
                If o Is System.DBNull.Value Then
                    _inv_invoice_detailno = CType(Nothing, Integer)
                Else
                    _inv_invoice_detailno = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("serialno", o) Then
                If o Is System.DBNull.Value Then
                    _serialno = CType(Nothing, String)
                Else
                    ' No 255-character truncation happens here; the length limit applies only in
                    ' the property setter.
                    _serialno = CType(o, String)
                End If
            End If
            If dict.TryGetValue("c_modified", o) Then
                If o Is System.DBNull.Value Then
                    _c_modified = CType(Nothing, System.Nullable(Of DateTime))
                Else
                    _c_modified = CType(o, System.Nullable(Of DateTime))
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            ' Null fields are written as Nothing, not DBNull.Value, while _FromDictionary accepts
            ' either.
            Dim dict = New Dictionary(Of String, Object)(4)
            dict("invoicedetailserialno") = _invoicedetailserialno
            dict("inv_invoice_detailno") = _inv_invoice_detailno
            dict("serialno") = _serialno
            dict("c_modified") = _c_modified

            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals. A column absent from colidx is skipped, so
        ''' a query that selects fewer columns leaves the other fields as they were.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim i As Integer = 0

            If colidx.TryGetValue("invoicedetailserialno", i) Then
                If reader.IsDBNull(i) Then
                    _invoicedetailserialno = CType(Nothing, Integer)
                Else
                    ' GetInt32 reads the column as an Int32 at ordinal i.
                    _invoicedetailserialno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("inv_invoice_detailno", i) Then
                If reader.IsDBNull(i) Then
                    _inv_invoice_detailno = CType(Nothing, Integer)
                Else
                    _inv_invoice_detailno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("serialno", i) Then
                If reader.IsDBNull(i) Then
                    _serialno = CType(Nothing, String)
                Else
                    _serialno = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("c_modified", i) Then
                If reader.IsDBNull(i) Then
                    _c_modified = CType(Nothing, System.Nullable(Of DateTime))
                Else
                    ' The DateTime read from the column is wrapped in a Nullable that has a value;
                    ' only a DBNull column leaves c_modified empty.
                    _c_modified = CType(reader.GetDateTime(i), System.Nullable(Of DateTime))
                End If
            End If
        End Sub
    End Class
End Namespace
