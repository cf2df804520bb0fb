' Maps one INV_INVOICE_DETAIL_SERIAL row onto a DDbase entity: a serial number text linked by a
' nullable key to an Inv_Invoice_Detail. Each column lives in a private field behind a property.
' Its setter passes the value through PropertyModify, stores it only when it differs, then calls
' PropertyHasChanged. The linked detail is held as a lazily loaded object beside its key; changing
' the key drops that object, and loadInv_Invoice_Detail or auto-load fetches it again through the
' _ddx context. Rows come in through _FromSQLReader or _FromDictionary, which write the fields
' directly, and go out through _ToDictionary.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Invoice
<System.Serializable(), DataContract()> _
Public Class Inv_Invoice_Detail_Serial
    Inherits DDbase


    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return "INV_INVOICE_DETAIL_SERIAL"
        End Get
    End Property
    ''' <summary>
    ''' Primary Key Property. 
    ''' Does not force a load of the object if not set.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            ' Reads and writes go through invoicedetailserialno; setting converts the Object to
            ' Int32 and runs the typed setter, notification included.
            Return Me.invoicedetailserialno
        End Get
        Set(value As Object)
            Me.invoicedetailserialno = value
        End Set
    End Property
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "invoicedetailserialno"
        End Get
    End Property

    ''' <summary>
    ''' PRIMARY KEY [System.Int32]
    ''' </summary>
    ReadOnly Property invoicedetailserialno_NiceID() As String
        Get
            Return Me.invoicedetailserialno.ToString
        End Get
    End Property
    Dim _invoicedetailserialno As System.Int32
    ''' <summary>
    '''  [INV_INVOICE_DETAIL_SERIAL.INVOICEDETAILSERIALNO] ([System.Int32])
    ''' </summary>
    <DataMember()> Public Overridable Property invoicedetailserialno() As System.Int32
        Get
            Return _invoicedetailserialno
        End Get
        Set(value As System.Int32)
            Dim changed = False
            ' PropertyModify may replace the incoming value, and its result, not the argument, is
            ' what gets compared and stored.
            value = PropertyModify("invoicedetailserialno", value)
            If _invoicedetailserialno <> value Then
                changed = True
            End If
            If changed Then
                _invoicedetailserialno = value
                PropertyHasChanged("invoicedetailserialno")
            End If
        End Set
    End Property

    Dim _inv_invoice_detailno As System.Nullable(Of System.Int32)
    ''' <summary>
    '''  [INV_INVOICE_DETAIL_SERIAL.INV_INVOICE_DETAILNO] ([System.Int32])
    ''' </summary>
    <DataMember()> Public Overridable Property inv_invoice_detailno() As System.Nullable(Of System.Int32)
        Get
            Return _inv_invoice_detailno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim changed = False
            ' A key of 0 becomes Nothing, so 0 and Nothing both mean no linked detail; a Nothing
            ' value makes the comparison yield Nothing, so the If is skipped.
            If value = 0 Then value = Nothing
            value = PropertyModify("inv_invoice_detailno", value)
            If value Is Nothing Then
                If _inv_invoice_detailno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_inv_invoice_detailno) Then
                    changed = True
                End If
            End If
            If changed Then
                ' The check runs only when a context is attached, the new key is not Nothing, the
                ' context is not loading and __checkForeignExists is set. In that case a key with
                ' no matching Inv_Invoice_Detail throws DatabaseNotFoundException and the old key
                ' stays in place.
                If Me._ddx IsNot Nothing AndAlso (value IsNot Nothing) AndAlso (Me._ddx._loading = False And Me.__checkForeignExists) AndAlso Not Me._ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice_Detail)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE_DETAIL #{0} Does Not Exist In Database [Inv_Invoice_Detail_Serial]", value))
                ' The held object belongs to the old key, so it is dropped and the next access
                ' loads the row for the new key.
                _Inv_Invoice_Detail = Nothing
                _inv_invoice_detailno = value
                PropertyHasChanged("inv_invoice_detailno")
            End If
        End Set
    End Property

    Dim _Inv_Invoice_Detail As Global.melredor.Invoice.Inv_Invoice_Detail = Nothing
    ''' <summary>
    '''  [INV_INVOICE_DETAIL_SERIAL.INV_INVOICE_DETAILNO] ([Inv_Invoice_Detail])
    ''' </summary>
    <Browsable(True), JsonIgnore(), IgnoreDataMember()>
    Public Overridable ReadOnly Property Inv_Invoice_Detail() As Global.melredor.Invoice.Inv_Invoice_Detail
        Get
            ' No key means no detail, so nothing is loaded or thrown.
            If _inv_invoice_detailno Is Nothing Then Return Nothing
            If _Inv_Invoice_Detail Is Nothing Then
                ' Without auto-load the caller must call loadInv_Invoice_Detail first. With
                ' auto-load the getter can still return Nothing, because loading quits silently
                ' when no context is set.
                If __AutoLoad Then
                    loadInv_Invoice_Detail()
                Else
                    Throw New Exception("Attempted to access Inv_Invoice_Detail before calling loadInv_Invoice_Detail [INV_INVOICE_DETAIL]")
                End If
            End If
            Return _Inv_Invoice_Detail
        End Get
    End Property
    ReadOnly Property inv_invoice_detailno_NiceID() As String
        Get
            If Me.inv_invoice_detailno Is Nothing Then Return Nothing
            Dim x = Me.inv_invoice_detailno : Return x.ToString
        End Get
    End Property
    Function isloadedInv_Invoice_Detail() As Boolean
        If _Inv_Invoice_Detail Is Nothing Then Return False Else Return True
    End Function
    Sub unloadInv_Invoice_Detail()
        _Inv_Invoice_Detail = Nothing
    End Sub
    Sub loadInv_Invoice_Detail(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim __ddcontext As MelreDorContext = Me._ddx
        ' With no context, auto-load mode skips loading quietly, while explicit loading throws.
        If __ddcontext Is Nothing Then If Me.__AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadInv_Invoice_Detail")
        If _inv_invoice_detailno Is Nothing Then
            _Inv_Invoice_Detail = Nothing
            Exit Sub
        End If
        ' Skips the fetch when the held object already has the current key, unless reload is True;
        ' for example, key 7 with a loaded detail keyed 7 returns at once.
        If _Inv_Invoice_Detail IsNot Nothing AndAlso reload = False AndAlso _Inv_Invoice_Detail.__primarykey = _inv_invoice_detailno Then Exit Sub 'we have this item already loaded
        If cached Then _Inv_Invoice_Detail = __ddcontext.LoadCached(Of Global.melredor.Invoice.Inv_Invoice_Detail)(_inv_invoice_detailno) Else _Inv_Invoice_Detail = __ddcontext.Load(Of Global.melredor.Invoice.Inv_Invoice_Detail)(_inv_invoice_detailno)
    End Sub
    ''' <summary>
    ''' Sets object and key together without the inv_invoice_detailno setter, so neither
    ''' PropertyModify nor the existence check is applied.
    ''' </summary>
    Sub setInv_Invoice_Detail(ob As Global.melredor.Invoice.Inv_Invoice_Detail)
        Dim changed As Boolean
        If Me.isloadedInv_Invoice_Detail Then
            If Me.Inv_Invoice_Detail IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Inv_Invoice_Detail = ob
        ' Nothing clears both key and object and always raises the change notification.
        If ob Is Nothing Then _inv_invoice_detailno = Nothing : changed = True : GoTo propch
        ' If the key already equals the object's key, e.g. both 12, the new object is stored but
        ' no notification is raised; a detail keyed 15 instead sets the key to 15 and notifies.
        If _inv_invoice_detailno IsNot Nothing AndAlso _inv_invoice_detailno = ob.__primarykey Then changed = False : Exit Sub
        _inv_invoice_detailno = Convert.ToInt32(ob.__primarykey)
        changed = True
propch:
        If changed Then PropertyHasChanged("inv_invoice_detailno")

    End Sub


    Dim _serialno As System.String
    ''' <summary>
    '''  [INV_INVOICE_DETAIL_SERIAL.SERIALNO] ([System.String])
    ''' </summary>
    <DataMember()> Public Overridable Property serialno() As System.String
        Get
            Return _serialno
        End Get
        Set(value As System.String)
            Dim changed = False
            If value IsNot Nothing Then
                ' Longer text is cut to its first 255 characters and counts as a change even when
                ' the cut text equals the stored value.
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
            End If
            value = PropertyModify("serialno", value)
            If value Is Nothing Then
                If _serialno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_serialno) Then
                    changed = True
                End If
            End If
            If changed Then
                _serialno = value
                PropertyHasChanged("serialno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gives each name accepted during sanitizing its type; the navigation name Inv_Invoice_Detail
    ''' is listed with the key's nullable Int32 type.
    ''' </summary>
    Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
        Dim d As New System.Collections.Generic.Dictionary(Of String, System.Type)(3)
        d("invoicedetailserialno") = GetType(System.Int32)
        d("inv_invoice_detailno") = GetType(System.Nullable(Of System.Int32))
        d("Inv_Invoice_Detail") = GetType(System.Nullable(Of System.Int32))
        d("serialno") = GetType(System.String)
        Return d
    End Function
    ''' <summary>
    ''' Shadows hides the base member so that this type's own field map is handed to
    ''' DDbase.SanitizeDictionary.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Update this object from a dictionary of values, sanitized against the table fields
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        ' Fields are written directly, so PropertyModify, truncation, the existence check and the
        ' notification all are skipped, and a held detail object is not dropped when its key
        ' changes. Names missing from dict leave their fields unchanged, and DBNull becomes
        ' Nothing, which is 0 for the Int32 key.
        Dim outvalue As Object = Nothing
        If dict.TryGetValue("invoicedetailserialno", outvalue) Then
            If outvalue Is DBNull.Value Then _invoicedetailserialno = Nothing Else _invoicedetailserialno = CType(outvalue, System.Int32)
        End If

        If dict.TryGetValue("inv_invoice_detailno", outvalue) Then
            If outvalue Is DBNull.Value Then _inv_invoice_detailno = Nothing Else _inv_invoice_detailno = CType(outvalue, System.Nullable(Of System.Int32))
        End If

        If dict.TryGetValue("serialno", outvalue) Then
            If outvalue Is DBNull.Value Then _serialno = Nothing Else _serialno = CType(outvalue, System.String)
        End If
    End Sub
    ''' <summary>
    ''' Create a dictionary of values representing the object
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' Holds column values only, not the loaded detail; a null key or text is stored as
        ' Nothing, not DBNull.
        Dim dict As New System.Collections.Generic.Dictionary(Of String, Object)(3)
        dict("invoicedetailserialno") = _invoicedetailserialno
        dict("inv_invoice_detailno") = _inv_invoice_detailno
        dict("serialno") = _serialno
        Return dict
    End Function

    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = Nothing

        ' colidx maps column names to reader ordinals; a column absent from it is skipped and its
        ' field keeps its value. DBNull leaves the Int32 key at 0.
        If colidx.TryGetValue("invoicedetailserialno", i) Then
            If reader.IsDBNull(i) Then _invoicedetailserialno = Nothing Else _invoicedetailserialno = reader.GetInt32(i)
        End If

        If colidx.TryGetValue("inv_invoice_detailno", i) Then
            If reader.IsDBNull(i) Then _inv_invoice_detailno = Nothing Else _inv_invoice_detailno = reader.GetInt32(i)
        End If

        If colidx.TryGetValue("serialno", i) Then
            If reader.IsDBNull(i) Then _serialno = Nothing Else _serialno = reader.GetString(i)
        End If

    End Sub

End Class

End Namespace
