' Maps one QUOTE_IMAGE row, keyed by quoteimageno, that links a quote to a document image through
' the nullable keys quoteno and docimgno. Rows are filled either from a data reader by
' _FromSQLReader or from a dictionary by _FromDictionary, and both write the backing fields
' directly. Later edits go through the property setters, which pass the value through
' PropertyModify and raise PropertyHasChanged only on a real change. Each foreign key has a
' companion object, Quote or Docimg, that is loaded lazily from the _ddx context and dropped
' whenever its key changes; the set methods keep the object and its key in step.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.Quote
<Serializable, DataContract> Public Class Quote_Image
    Inherits DDBase
    
#Region "Field Information Methods"

    ''' <summary>
    ''' Builds the column-name-to-type table that DDBase.SanitizeDictionary uses; a new table is
    ''' built on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim f As New Dictionary(Of String, Type)(3)
        f("quoteimageno") = GetType(Integer)
        f("quoteno") = GetType(System.Nullable(Of Integer))
        f("Quote") = GetType(System.Nullable(Of Integer))
        f("docimgno") = GetType(System.Nullable(Of Integer))
        f("Docimg") = GetType(System.Nullable(Of Integer))
        Return f
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDBase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Copies the known keys straight into the backing fields. Unlike the setters, it skips
    ''' PropertyModify, change notifications, the foreign-key existence checks and the clearing of a
    ''' cached Quote or Docimg. An absent key leaves its field untouched, and DBNull clears it,
    ''' which gives 0 for the non-nullable quoteimageno. With sanitize True the input is first
    ''' filtered through the _Fields table.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing

        If dict.TryGetValue("quoteimageno", o) Then
            If o Is DBNull.Value Then
                Me._quoteimageno = Nothing
            Else
                Me._quoteimageno = o
            End If
        End If

        If dict.TryGetValue("quoteno", o) Then
            If o Is DBNull.Value Then
                Me._quoteno = Nothing
            Else
                ' DirectCast needs a boxed Integer or Nothing here; any other boxed numeric type,
                ' such as a Long, throws InvalidCastException.
                Me._quoteno = DirectCast(o, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("docimgno", o) Then
            If o Is DBNull.Value Then
                Me._docimgno = Nothing
            Else
                Me._docimgno = DirectCast(o, System.Nullable(Of Integer))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits the same three keys that _FromDictionary reads, so its output can be fed back to
    ''' rebuild the column values; null keys come out as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(3)
        d("quoteimageno") = Me._quoteimageno
        d("quoteno") = Me._quoteno
        d("docimgno") = Me._docimgno
        Return d
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and a column missing from it is skipped so its
    ''' field keeps its earlier value. Like _FromDictionary, this writes fields directly with no
    ''' notifications, and GetInt32 expects each column to hold a 32-bit integer.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ord As Integer = Nothing
        If colidx.TryGetValue("quoteimageno", ord) Then
            If reader.IsDBNull(ord) Then
                Me._quoteimageno = Nothing
            Else
                Me._quoteimageno = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("quoteno", ord) Then
            If reader.IsDBNull(ord) Then
                Me._quoteno = Nothing
            Else
                Me._quoteno = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("docimgno", ord) Then
            If reader.IsDBNull(ord) Then
                Me._docimgno = Nothing
            Else
                Me._docimgno = reader.GetInt32(ord)
            End If
        End If
    End Sub
#End Region
#Region "Base Overrides"

    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "QUOTE_IMAGE"
        End Get
    End Property

    ''' <summary>
    ''' Setting the key runs the quoteimageno setter, so PropertyModify and the change notification
    ''' apply; the Object value is converted to Integer on the way in.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.quoteimageno
        End Get
        Set(ByVal value As Object)
            Me.quoteimageno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "quoteimageno"
        End Get
    End Property
#End Region

#Region "Column Data Properties"

    '---------------------------

    Public ReadOnly Property quoteimageno_NiceID() As String
        Get
            ' Never Nothing: a key of 0 yields "0".
            Return Me.quoteimageno.ToString
        End Get
    End Property

    ''' <summary>
    ''' NOT NULL
    ''' LOCKED
    ''' 
    ''' </summary>
    ''' <value>As Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Private _quoteimageno As Integer
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property quoteimageno() As Integer
        Get
            Return Me._quoteimageno
        End Get
        Set(ByVal value As Integer)
            Dim bModified As Boolean = False
            ' PropertyModify may replace the incoming value, and whatever it returns is what gets
            ' compared and stored.
            value = CInt(PropertyModify("quoteimageno", value))

            If Me._quoteimageno <> value Then
                bModified = True
            End If
            If bModified Then
                'Code to marshall data types prior to storage.
                Me._quoteimageno = value

                Me.PropertyHasChanged("quoteimageno")
            End If
        End Set
    End Property

    '---------------------------

    ''' <summary>
    ''' 
    ''' REFERENCES "QUOTE"
    ''' 
    ''' </summary>
    ''' <value>As System.Nullable(Of Integer)</value>
    ''' <returns>System.Nullable(Of Integer)</returns>
    ''' <remarks></remarks>
    Private _quoteno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property quoteno() As System.Nullable(Of Integer)
        Get
            Return Me._quoteno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Zero counts as no reference, so assigning 0 clears the key. For example, with
            ' quoteno 12, assigning 0 becomes Nothing, counts as a change, drops _Quote and raises
            ' the notification.
            If value = 0 Then
                value = Nothing
            End If
            Dim bModified As Boolean = False
            value = DirectCast(PropertyModify("quoteno", value), System.Nullable(Of Integer))

            If Not value.HasValue Then
                If Me._quoteno.HasValue Then
                    bModified = True
                End If
            ElseIf Not value.Equals(Me._quoteno) Then
                bModified = True
            End If
            If bModified Then
                ' The existence lookup runs only when a context is attached, the new key is not
                ' null, the context is not loading and __checkForeignExists is set. Otherwise any
                ' key is accepted without a database query.
                If Not Me._ddx Is Nothing AndAlso value IsNot Nothing AndAlso
                (Not Me._ddx._loading And Me.__checkForeignExists) AndAlso
                Not Me._ddx.Exists(Of Global.melredor.Quote.Quote)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("QUOTE #{0} Does Not Exist In Database [Quote_Image]", value))
                End If

                ' The cached object belongs to the old key, so it is dropped, and the next Quote
                ' access or loadQuote call fetches the row for the new key.
                Me._Quote = Nothing

                'Code to marshall data types prior to storage.
                Me._quoteno = value

                Me.PropertyHasChanged("quoteno")
            End If
        End Set
    End Property
#End Region

#Region "Related Table Properties"

    '---------------------------
    Private _Quote As Global.melredor.Quote.Quote = Nothing
    <Browsable(True), JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember> _
    Public Overridable ReadOnly Property Quote() As Global.melredor.Quote.Quote
        Get
            ' A null key means there is no related quote, and the context is never touched.
            If Not Me._quoteno.HasValue Then
                Return Nothing
            End If

            ' With __AutoLoad the quote is fetched on first access; if no context is attached,
            ' loadQuote returns quietly and this yields Nothing. Without __AutoLoad the caller
            ' must call loadQuote first, or an exception is thrown.
            If Me._Quote Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadQuote()
                Else
                    Throw New System.Exception("Attempted to access Quote before calling loadQuote [QUOTE]")
                End If
            End If

            Return Me._Quote
        End Get
    End Property

    Public ReadOnly Property quoteno_NiceID() As String
        Get
            If Not Me.quoteno.HasValue Then
                Return Nothing
            End If

            Return Me.quoteno.ToString
        End Get
    End Property


    '// has loaded
    Public Function isloadedQuote() As Boolean
        If Me._Quote Is Nothing Then
            Return False
        End If

        Return True
    End Function

    '// reset
    Public Sub unloadQuote()
        Me._Quote = Nothing
    End Sub

    '// load
    Public Sub loadQuote(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        ' Without a context the call does nothing under __AutoLoad and throws otherwise.
        Dim dc As melredor.MelreDorContext = Me._ddx

        If dc Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set - loadQuote")
            End If
        End If

        ' A null key clears the cached object. Otherwise the load is skipped only when an object
        ' is cached, reload is False and its primary key equals quoteno. For example, with quoteno
        ' 7 a cached quote keyed 7 is kept, while one keyed 5 is replaced by a fresh load of 7.
        If Not Me._quoteno.HasValue Then
            'if foreign key is null, the object must be null.
            Me._Quote = Nothing
        Else

            '// load if they say to reload
            '// or if we haven't previously loaded
            '// or if our _Quote is stale


            If (Me._Quote IsNot Nothing AndAlso Not reload AndAlso
                (Me._Quote Is Nothing OrElse
                    Not (Me._Quote.__primarykey <> Me._quoteno))) Then
                'if the call was not to reload, we aren't alrady loaded, we are loaded and the local primary key value is the same as the FK
                ' we are already  loaded and do not need to load again
                Exit Sub
            End If

            ' cached chooses the context's LoadCached over Load; both receive the key, and their
            ' result replaces _Quote.
            If cached Then
                Me._Quote = dc.LoadCached(Of Global.melredor.Quote.Quote)(Me._quoteno)
            Else
                Me._Quote = dc.Load(Of Global.melredor.Quote.Quote)(Me._quoteno)
            End If


        End If
    End Sub


    '// Sets the foreign ob
    Public Sub setQuote(ob As Global.melredor.Quote.Quote)
        ' Stores the object, then aligns quoteno with its primary key by writing the field
        ' directly, so the setter's zero rule, PropertyModify and the existence check are not
        ' applied. When ob is non-null, the quoteno notification fires only if the key actually
        ' changes; when ob is Nothing, the key is cleared and the earlier comparison with the held
        ' object decides. For example, with quoteno 7, passing a quote keyed 9 sets quoteno to 9
        ' and notifies, while one keyed 7 does not.
        Dim _propertyHasChanged As Boolean
        If Me.isloadedQuote() Then
            If Me.Quote IsNot ob Then
                _propertyHasChanged = True
            Else
                _propertyHasChanged = False
            End If
        Else
            _propertyHasChanged = True
        End If

        ' Set object regardless of whether property changed or not.
        Me._Quote = ob

        If ob Is Nothing Then
            Me._quoteno = Nothing
        Else
            If Me._quoteno IsNot Nothing AndAlso Me._quoteno = ob.__primarykey Then
                _propertyHasChanged = False
            Else
                Me._quoteno = Convert.ToInt32(ob.__primarykey)
                _propertyHasChanged = True
            End If
        End If

        If _propertyHasChanged Then Call Me.PropertyHasChanged("quoteno")
    End Sub

    '---------------------------
    Private _docimgno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Follows the same rules as quoteno: 0 becomes Nothing, the C_Document_Image existence check
    ''' runs under the same conditions, and a change discards the cached Docimg.
    ''' </summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property docimgno() As System.Nullable(Of Integer)
        Get
            Return Me._docimgno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If value = 0 Then
                value = Nothing
            End If
            Dim bModified As Boolean = False
            value = DirectCast(PropertyModify("docimgno", value), System.Nullable(Of Integer))

            If Not value.HasValue Then
                If Me._docimgno.HasValue Then
                    bModified = True
                End If
            ElseIf Not value.Equals(Me._docimgno) Then
                bModified = True
            End If
            If bModified Then
                If Not Me._ddx Is Nothing AndAlso value IsNot Nothing AndAlso
                (Not Me._ddx._loading And Me.__checkForeignExists) AndAlso
                Not Me._ddx.Exists(Of Global.melredor.Common.C_Document_Image)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Quote_Image]", value))
                End If

                Me._Docimg = Nothing

                'Code to marshall data types prior to storage.
                Me._docimgno = value

                Me.PropertyHasChanged("docimgno")
            End If
        End Set
    End Property


    Private _Docimg As Global.melredor.Common.C_Document_Image = Nothing
    ''' <summary>
    ''' Same lazy-load contract as Quote, backed by loadDocimg: Nothing for a null key, an automatic
    ''' load under __AutoLoad, and an exception otherwise.
    ''' </summary>
    <Browsable(True), JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember> _
    Public Overridable ReadOnly Property Docimg() As Global.melredor.Common.C_Document_Image
        Get
            If Not Me._docimgno.HasValue Then
                Return Nothing
            End If

            If Me._Docimg Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadDocimg()
                Else
                    Throw New System.Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
                End If
            End If

            Return Me._Docimg
        End Get
    End Property

    ''' <summary>
    ''' Nothing for a null key, otherwise the number as text.
    ''' </summary>
    Public ReadOnly Property docimgno_NiceID() As String
        Get
            If Not Me.docimgno.HasValue Then
                Return Nothing
            End If

            Return Me.docimgno.ToString
        End Get
    End Property


    '// has loaded
    Public Function isloadedDocimg() As Boolean
        If Me._Docimg Is Nothing Then
            Return False
        End If

        Return True
    End Function

    '// reset
    Public Sub unloadDocimg()
        Me._Docimg = Nothing
    End Sub

    '// load
    Public Sub loadDocimg(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        ' Mirrors loadQuote for docimgno: a cached image is kept only when reload is False and its
        ' primary key equals docimgno, and cached chooses LoadCached over Load.
        Dim dc As melredor.MelreDorContext = Me._ddx

        If dc Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set - loadDocimg")
            End If
        End If

        If Not Me._docimgno.HasValue Then
            'if foreign key is null, the object must be null.
            Me._Docimg = Nothing
        Else

            '// load if they say to reload
            '// or if we haven't previously loaded
            '// or if our _Docimg is stale


            If (Me._Docimg IsNot Nothing AndAlso Not reload AndAlso
                (Me._Docimg Is Nothing OrElse
                    Not (Me._Docimg.__primarykey <> Me._docimgno))) Then
                'if the call was not to reload, we aren't alrady loaded, we are loaded and the local primary key value is the same as the FK
                ' we are already  loaded and do not need to load again
                Exit Sub
            End If

            If cached Then
                Me._Docimg = dc.LoadCached(Of Global.melredor.Common.C_Document_Image)(Me._docimgno)
            Else
                Me._Docimg = dc.Load(Of Global.melredor.Common.C_Document_Image)(Me._docimgno)
            End If

        End If
    End Sub


    '// Sets the foreign ob
    Public Sub setDocimg(ob As Global.melredor.Common.C_Document_Image)
        ' Mirrors setQuote: stores the image, copies its primary key into docimgno without the
        ' setter's checks, and notifies docimgno only when the key changes.
        Dim _propertyHasChanged As Boolean
        If Me.isloadedDocimg() Then
            If Me.Docimg IsNot ob Then
                _propertyHasChanged = True
            Else
                _propertyHasChanged = False
            End If
        Else
            _propertyHasChanged = True
        End If

        ' Set object regardless of whether property changed or not.
        Me._Docimg = ob

        If ob Is Nothing Then
            Me._docimgno = Nothing
        Else
            If Me._docimgno IsNot Nothing AndAlso Me._docimgno = ob.__primarykey Then
                _propertyHasChanged = False
            Else
                Me._docimgno = Convert.ToInt32(ob.__primarykey)
                _propertyHasChanged = True
            End If
        End If

        If _propertyHasChanged Then Call Me.PropertyHasChanged("docimgno")
    End Sub



#End Region

End Class
End Namespace
