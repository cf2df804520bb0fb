' Holds one link row between an invoice and a document image: an integer key plus two optional
' integer foreign keys, each paired with a lazily loaded related object. Rows enter through
' _FromSQLReader or _FromDictionary, which write the backing fields directly. Property setters
' instead pass each value through PropertyModify, may check that the target row exists, and then
' report the change through PropertyHasChanged. Each related object is cached in a private field
' and filled through _ddx by its load method, or set directly with its set method, which also
' updates the key. _ddx must be assigned before loading, unless __autoload is on, in which case
' loading quietly does nothing.
Imports Newtonsoft.Json
Imports System.ComponentModel

Imports melredor.DD.Common

Namespace DD.Invoice
<Serializable, Runtime.Serialization.DataContract>
Public Class Inv_Invoice_Image
    Inherits DDbase
    ''' <summary>
    ''' These overrides give the base class the table name, key value and key column name for this
    ''' type.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "INV_INVOICE_IMAGE"
        End Get
    End Property
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return invoiceimageno
        End Get
        Set(value As Object)
            ' CInt throws if the value cannot be converted to an integer, so only
            ' integer-convertible keys can be assigned here.
            invoiceimageno = CInt(value)
        End Set
    End Property
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "invoiceimageno"
        End Get
    End Property
    Public ReadOnly Property invoiceimageno_NiceID As String
        Get
            Return invoiceimageno.ToString
        End Get
    End Property
    Private _invoiceimageno As Integer
    <RunTime.Serialization.DataMember>
    Public Overridable Property invoiceimageno As Integer
        Get
            Return _invoiceimageno
        End Get
        Set(value As Integer)
            Dim mret As Boolean = False
            ' The value returned by PropertyModify, not the caller's value, is what gets compared
            ' and stored.
            value = PropertyModify("invoiceimageno", value)
            If _invoiceimageno <> value Then mret = True
            If mret Then
                _invoiceimageno = value
                PropertyHasChanged("invoiceimageno")
            End If
        End Set
    End Property

    Private _invoiceno As Integer?
    <RunTime.Serialization.DataMember>
    Public Overridable Property invoiceno As Integer?
        Get
            Return _invoiceno
        End Get
        Set(value As Integer?)
            ' A key of 0 is stored as Nothing, so 0 and Nothing both mean no linked invoice. A
            ' Nothing value compares to 0 as Nothing, which VB treats as False here.
            If value = 0 Then
                value = Nothing
            End If
            Dim mret As Boolean = False
            value = PropertyModify("invoiceno", value)
            ' A change is flagged only when the stored value really differs. For example, going
            ' from Nothing to 5 or from 5 to 7 counts, while 5 to 5 does not.
            If value Is Nothing Then
                If _invoiceno IsNot Nothing Then mret = True
            ElseIf Not value.Equals(_invoiceno) Then
                mret = True
            End If
            If mret Then
                If _ddx IsNot Nothing Then
                    If value IsNot Nothing Then
                        ' The existence check runs only when a data context is attached, the new
                        ' key is not Nothing, the context is not loading, and __checkForeignExists
                        ' is set. If the check throws, the field and the cached object stay
                        ' unchanged.
                        If Not _ddx._loading And __checkForeignExists Then
                            If Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Inv_Invoice_Image]", value))
                        End If
                    End If
                End If
                ' Drops the cached invoice so the next access loads the object for the new key
                ' rather than the old one.
                _Invoice = Nothing
                _invoiceno = value
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property
    <JsonIgnore, Browsable(True), Runtime.Serialization.IgnoreDataMember>
    Public Overridable ReadOnly Property Invoice As Global.melredor.Invoice.Inv_Invoice
        Get
            ' With no key this returns Nothing without touching _ddx. With a key but no cached
            ' object, it loads when auto-load is on and throws otherwise. When auto-load is on but
            ' _ddx is missing, loadInvoice returns early, so this can still return Nothing.
            If Not _invoiceno.HasValue Then Return Nothing
            If _Invoice Is Nothing Then
                If __AutoLoad Then
                    loadInvoice()
                Else
                    Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
                End If
            End If
            Return _Invoice
        End Get
    End Property
    Public ReadOnly Property invoiceno_NiceID As String
        Get
            If Not invoiceno.HasValue Then Return Nothing
            Return invoiceno.ToString
        End Get
    End Property
    Dim _Invoice As Global.melredor.Invoice.Inv_Invoice = Nothing
    Public Function isloadedInvoice() As Boolean
        If _Invoice Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadInvoice()
        _Invoice = Nothing
    End Sub
    Public Sub loadInvoice(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        ' Without a data context, loading is an error only when auto-load is off. Otherwise it
        ' returns silently and leaves the cache as it was.
        If _ddx Is Nothing Then
            If Not __autoload Then
                Throw New Exception("_ddx DataContext not set - loadInvoice")
            Else
                Return
            End If
        End If

        If _invoiceno Is Nothing Then
            _Invoice = Nothing
            Exit Sub 'Don't bother trying to load it - the reference key is not set
        End If

        ' Loads when nothing is cached, when a reload is asked for, or when the cached object's
        ' key no longer matches the stored key. For example, a cached invoice 5 with _invoiceno
        ' set to 7 is replaced. The cached flag picks LoadCached over Load.
        If (_Invoice Is Nothing) OrElse reload OrElse (_Invoice IsNot Nothing AndAlso _Invoice.__primarykey <> _invoiceno) Then
            If cached Then
                _Invoice = _ddx.LoadCached(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
            Else
                _Invoice = _ddx.Load(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the object and its key together, skipping PropertyModify and the existence check. A
    ''' change is reported when the key is assigned from a new object, or when the object is cleared
    ''' after none was loaded or a different one was. Passing an object whose key equals the current
    ''' key reports nothing, even if a different instance was loaded before.
    ''' </summary>
    Public Sub setInvoice(ByVal ob As Global.melredor.Invoice.Inv_Invoice)
        Dim changeit As Boolean
        If isloadedInvoice() Then
            ' The Invoice getter is safe to call here because isloadedInvoice has just confirmed a
            ' cached object, so it will not try to load.
            If Not (Invoice Is ob) Then changeit = True Else changeit = False
        Else
            changeit = True
        End If
        _Invoice = ob

        If ob Is Nothing Then
            _invoiceno = Nothing
        ElseIf _invoiceno.HasValue AndAlso _invoiceno = ob.__primarykey Then
            changeit = False
        Else
            ' The object's key is converted with Convert.ToInt32, so a key that is not convertible
            ' to an integer throws. By this point _Invoice already holds ob.
            _invoiceno = Convert.ToInt32(ob.__primarykey)
            changeit = True
        End If
        If changeit Then PropertyHasChanged("invoiceno")
    End Sub

    Private _docimgno As Integer?
    <RunTime.Serialization.DataMember>
    Public Overridable Property docimgno As Integer?
        Get
            Return _docimgno
        End Get
        Set(value As Integer?)
            ' Works the same way as invoiceno: 0 becomes Nothing, and only a real difference
            ' passes through the existence check and the change report.
            If value = 0 Then
                value = Nothing
            End If
            Dim mret As Boolean = False
            value = PropertyModify("docimgno", value)
            If value Is Nothing Then
                If _docimgno IsNot Nothing Then mret = True
            ElseIf Not value.Equals(_docimgno) Then
                mret = True
            End If
            If mret Then
                If _ddx IsNot Nothing Then
                    If value IsNot Nothing Then
                        If Not _ddx._loading And __checkForeignExists Then
                            If Not _ddx.Exists(Of Global.melredor.Common.C_Document_Image)(value) Then Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Inv_Invoice_Image]", value))
                        End If
                    End If
                End If
                ' Clearing the cached image here keeps Docimg from returning the object for the
                ' previous key.
                _Docimg = Nothing
                _docimgno = value
                PropertyHasChanged("docimgno")
            End If
        End Set
    End Property
    <Browsable(True), Runtime.Serialization.IgnoreDataMember, JsonIgnore>
    Public Overridable ReadOnly Property Docimg As Global.melredor.Common.C_Document_Image
        Get
            ' Same rule as Invoice: Nothing without a key; load on first access only under
            ' auto-load, otherwise throw.
            If Not _docimgno.HasValue Then Return Nothing
            If _Docimg Is Nothing Then
                If __AutoLoad Then
                    loadDocimg()
                Else
                    Throw New Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
                End If
            End If
            Return _Docimg
        End Get
    End Property
    Public ReadOnly Property docimgno_NiceID As String
        Get
            If Not docimgno.HasValue Then Return Nothing
            Return docimgno.ToString
        End Get
    End Property
    Dim _Docimg As Global.melredor.Common.C_Document_Image = Nothing
    Public Function isloadedDocimg() As Boolean
        If _Docimg Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadDocimg()
        _Docimg = Nothing
    End Sub
    Public Sub loadDocimg(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        If _ddx Is Nothing Then
            If Not __autoload Then
                Throw New Exception("_ddx DataContext not set - loadDocimg")
            Else
                Return
            End If
        End If

        If _docimgno Is Nothing Then
            _Docimg = Nothing
            Exit Sub 'Don't bother trying to load it - the reference key is not set
        End If

        ' Reloads on request or when the cached image's key differs from _docimgno, and otherwise
        ' keeps the cached instance.
        If (_Docimg Is Nothing) OrElse reload OrElse (_Docimg IsNot Nothing AndAlso _Docimg.__primarykey <> _docimgno) Then
            If cached Then
                _Docimg = _ddx.LoadCached(Of Global.melredor.Common.C_Document_Image)(_docimgno)
            Else
                _Docimg = _ddx.Load(Of Global.melredor.Common.C_Document_Image)(_docimgno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors setInvoice: sets the cached image and docimgno together, bypassing PropertyModify
    ''' and the existence check.
    ''' </summary>
    Public Sub setDocimg(ByVal ob As Global.melredor.Common.C_Document_Image)
        Dim changeit As Boolean
        If isloadedDocimg() Then
            If Not (Docimg Is ob) Then changeit = True Else changeit = False
        Else
            changeit = True
        End If
        _Docimg = ob
        If ob Is Nothing Then
            _docimgno = Nothing
        ElseIf _docimgno.HasValue AndAlso _docimgno = ob.__primarykey Then
            changeit = False
        Else
            _docimgno = Convert.ToInt32(ob.__primarykey)
            changeit = True
        End If
        If changeit Then PropertyHasChanged("docimgno")
    End Sub


    ''' <summary>
    ''' Describes the accepted keys and their types for SanitizeDictionary, including the names of
    ''' the related-object properties.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim f As New Dictionary(Of String, Type)(3)
        f("invoiceimageno") = GetType(Integer)
        f("invoiceno") = GetType(Integer?)
        f("Invoice") = GetType(Integer?)
        f("docimgno") = GetType(Integer?)
        f("Docimg") = GetType(Integer?)
        Return f
    End Function
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes backing fields directly, with no PropertyModify, change report or existence check,
    ''' and leaves cached related objects in place. A stale cached object is still caught by the key
    ''' comparison in the load methods. Keys missing from the dictionary leave their field
    ''' untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim obj As Object = Nothing
        If dict.TryGetValue("invoiceimageno", obj) Then
            If obj Is DBNull.Value Then
                ' Nothing assigned to an Integer becomes 0, so a DBNull key reads back as 0.
                _invoiceimageno = Nothing
            Else
                _invoiceimageno = CInt(obj)
            End If
        End If
        If dict.TryGetValue("invoiceno", obj) Then
            If obj Is DBNull.Value Then
                _invoiceno = Nothing
            Else
                _invoiceno = CType(obj, Integer?)
            End If
        End If
        If dict.TryGetValue("docimgno", obj) Then
            If obj Is DBNull.Value Then
                _docimgno = Nothing
            Else
                _docimgno = CType(obj, Integer?)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns only the three stored keys. Unset foreign keys are written as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(3)
        d("invoiceimageno") = _invoiceimageno
        d("invoiceno") = _invoiceno
        d("docimgno") = _docimgno
        Return d
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns absent from it are skipped. Present
    ''' non-null columns are read with GetInt32, so they must hold 32-bit integers.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim coli As Integer = 0
        If colidx.TryGetValue("invoiceimageno", coli) Then
            If reader.IsDBNull(coli) Then
                _invoiceimageno = Nothing
            Else
                _invoiceimageno = reader.GetInt32(coli)
            End If
        End If
        If colidx.TryGetValue("invoiceno", coli) Then
            If reader.IsDBNull(coli) Then
                _invoiceno = Nothing
            Else
                _invoiceno = reader.GetInt32(coli)
            End If
        End If
        If colidx.TryGetValue("docimgno", coli) Then
            If reader.IsDBNull(coli) Then
                _docimgno = Nothing
            Else
                _docimgno = reader.GetInt32(coli)
            End If
        End If
    End Sub
End Class
End Namespace
