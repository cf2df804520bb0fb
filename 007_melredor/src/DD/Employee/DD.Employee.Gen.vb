' Defines three records, each mapping one database table (EMP_LEAVE_UNPAID_IMAGE, EMP_MEDICALFUND,
' EMP_NATURE) onto typed fields on top of DDbase. Every property setter first passes the incoming
' value through PropertyModify. It then compares the result with the stored value and calls
' PropertyHasChanged only when the value really differs; text is cut to its column width and the
' decimal is clamped before this step. Rows come in through _FromSQLReader or _FromDictionary,
' which both write the backing fields directly, and go out through _ToDictionary. The image record
' also holds two optional integer links, each paired with an object that the shared context _ddx
' loads on demand and that is dropped whenever its key changes.
Option Strict Off
Imports melredor.Common

Namespace DD.Employee
    ''' <summary>
    ''' Record with an integer key column and two optional integer links, one to an unpaid-leave
    ''' record and one to a document image. In both links 0 is normalised to no link.
    ''' </summary>
    <Serializable()> <System.Runtime.Serialization.DataContract()> Public Class Emp_Leave_Unpaid_Image
        Inherits DDbase

        <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
            Get
                Return "EMP_LEAVE_UNPAID_IMAGE"
            End Get
        End Property

        ''' <summary>
        ''' Generic key access routed through unpaidleaveimageno. Option Strict Off lets an Object
        ''' value be converted to Integer implicitly, and the value still goes through
        ''' PropertyModify and change notification.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides Property __primarykey() As Object
            Get
                Return unpaidleaveimageno
            End Get
            Set(ByVal value As Object)
                unpaidleaveimageno = value
            End Set
        End Property

        ''' <summary>
        ''' Same column-name text that _Fields, _ToDictionary and _FromSQLReader use for the key.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "unpaidleaveimageno"
            End Get
        End Property

        ''' <summary>
        ''' Plain text of the integer key; the default key of 0 gives "0".
        ''' </summary>
        Public ReadOnly Property unpaidleaveimageno_NiceID() As String
            Get
                Return unpaidleaveimageno.ToString
            End Get
        End Property
        Private _unpaidleaveimageno As Integer
        <System.Runtime.Serialization.DataMember()> Public Overridable Property unpaidleaveimageno() As Integer
            Get
                Return _unpaidleaveimageno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' The value returned by PropertyModify replaces the caller's value before the
                ' comparison. Setting the same key twice therefore raises PropertyHasChanged only
                ' once.
                value = Me.PropertyModify("unpaidleaveimageno", value)
                If _unpaidleaveimageno <> value Then hasChanged = True
                If hasChanged Then
                    _unpaidleaveimageno = value
                    Me.PropertyHasChanged("unpaidleaveimageno")
                End If
            End Set
        End Property

        Private _unpaidleaveno As System.Nullable(Of Integer)
        <System.Runtime.Serialization.DataMember()> Public Overridable Property unpaidleaveno() As System.Nullable(Of Integer)
            Get
                Return _unpaidleaveno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                ' 0 and Nothing both mean no linked leave. Setting 0 while the field holds 12
                ' stores Nothing, counts as a change and clears the cached object.
                If value Is Nothing OrElse value = 0 Then value = Nothing
                Dim hasChanged As Boolean = False
                value = Me.PropertyModify("unpaidleaveno", value)
                ' Nullable comparison is done by hand. Nothing counts as a change only if a key
                ' was stored; otherwise Equals compares the numbers, so writing 12 over 12 changes
                ' nothing.
                If value Is Nothing Then
                    If _unpaidleaveno IsNot Nothing Then hasChanged = True
                ElseIf Not value.Equals(_unpaidleaveno) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    ' The linked row is checked only when a context is attached, the new value is
                    ' not Nothing, the context is not loading and __checkForeignExists is set. A
                    ' missing row throws before any field is touched, so the old key and cached
                    ' object stay in place.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Employee.Emp_Leave_Unpaid)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("EMP_LEAVE_UNPAID #{0} Does Not Exist In Database [Emp_Leave_Unpaid_Image]", value))
                        End If
                    End If
                    ' Clearing the cached object before storing the new key stops Unpaidleave from
                    ' returning the record of the old key. The next access fetches the matching
                    ' one.
                    _Unpaidleave = Nothing
                    _unpaidleaveno = value
                    Me.PropertyHasChanged("unpaidleaveno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Cached linked record for _unpaidleaveno. Nothing here means either no key or not yet
        ''' loaded.
        ''' </summary>
        Private _Unpaidleave As Global.melredor.Employee.Emp_Leave_Unpaid = Nothing
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> Public Overridable ReadOnly Property Unpaidleave() As Global.melredor.Employee.Emp_Leave_Unpaid
            Get
                ' With no key the getter returns Nothing without using the context. With a key but
                ' no cached object, auto-load fetches it; otherwise loadUnpaidleave must have been
                ' called first. If auto-load is on but no context is attached, loadUnpaidleave
                ' returns early and the getter yields Nothing.
                If Me._unpaidleaveno Is Nothing Then Return Nothing
                If _Unpaidleave Is Nothing Then
                    If __AutoLoad Then
                        loadUnpaidleave()
                    Else
                        Throw New Exception("Attempted to access Unpaidleave before calling loadUnpaidleave [EMP_LEAVE_UNPAID]")
                    End If
                End If
                Return _Unpaidleave
            End Get
        End Property

        Public ReadOnly Property unpaidleaveno_NiceID() As String
            Get
                ' Returns Nothing when no leave is linked, so callers can tell a missing link from
                ' a number's text.
                If Not Me.unpaidleaveno Is Nothing Then
                    Return Me.unpaidleaveno.ToString
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' True only while a linked object is held in the cache. A null key or a call to
        ''' unloadUnpaidleave leaves it False.
        ''' </summary>
        Public Function isloadedUnpaidleave() As Boolean
            If _Unpaidleave Is Nothing Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Drops only the cached object and keeps the key, so a later access or loadUnpaidleave
        ''' fetches it again.
        ''' </summary>
        Public Sub unloadUnpaidleave()
            _Unpaidleave = Nothing
        End Sub

        ''' <summary>
        ''' Fills _Unpaidleave from the context. reload forces a fresh fetch even when the cached
        ''' object matches, and cached switches from Load to the context's LoadCached.
        ''' </summary>
        Public Sub loadUnpaidleave(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim lddx As MelreDorContext = _ddx
            If lddx Is Nothing Then
                ' In auto-load mode the getter calls this implicitly, so a missing context just
                ' ends the call. Called directly with auto-load off, it throws instead.
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - " & "loadUnpaidleave")
            End If
            If _unpaidleaveno Is Nothing Then
                _Unpaidleave = Nothing
            Else
                If _Unpaidleave IsNot Nothing Then
                    ' A cached object is reused only when reload is False and its own key equals
                    ' _unpaidleaveno. For example, cached key 12 with field 12 returns at once,
                    ' while field 15 falls through to a new load.
                    If reload = False AndAlso _Unpaidleave IsNot Nothing AndAlso _Unpaidleave.__primarykey = _unpaidleaveno Then
                        Return
                    End If
                End If
                If cached Then
                    _Unpaidleave = lddx.LoadCached(Of Global.melredor.Employee.Emp_Leave_Unpaid)(_unpaidleaveno)
                Else
                    _Unpaidleave = lddx.Load(Of Global.melredor.Employee.Emp_Leave_Unpaid)(_unpaidleaveno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Links an object directly and takes the key from it, notifying under unpaidleaveno only
        ''' when the key differs. Unlike the unpaidleaveno setter, it does not call PropertyModify
        ''' or check that the row exists.
        ''' </summary>
        Public Sub setUnpaidleave(ByVal ob As Global.melredor.Employee.Emp_Leave_Unpaid)
            Dim haschanged As Boolean
            ' Trace: the field holds 5, nothing is cached and ob has key 5. haschanged starts
            ' True, but the equal keys reset it to False, so nothing fires. With ob key 7, the
            ' field becomes 7 and one notification fires.
            If Me.isloadedUnpaidleave Then
                haschanged = If(Me.Unpaidleave Is ob, False, True)
            Else
                haschanged = True
            End If
            _Unpaidleave = ob
            ' Passing Nothing clears the key. Whether a notification fires then depends only on
            ' the comparison with the previously cached object above.
            If ob Is Nothing Then
                _unpaidleaveno = Nothing
            Else
                If _unpaidleaveno IsNot Nothing AndAlso _unpaidleaveno = ob.__primarykey Then
                    haschanged = False
                Else
                    ' Convert.ToInt32 turns the Object key into an Integer. The equality test just
                    ' above relies on Option Strict Off to compare Integer? with Object.
                    _unpaidleaveno = Convert.ToInt32(ob.__primarykey)
                    haschanged = True
                End If
            End If
            If haschanged Then Me.PropertyHasChanged("unpaidleaveno")
        End Sub

        Private _docimgno As System.Nullable(Of Integer)
        <System.Runtime.Serialization.DataMember()> Public Overridable Property docimgno() As System.Nullable(Of Integer)
            Get
                Return _docimgno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                ' Follows the unpaidleaveno rules: 0 becomes no image, and a new non-null key is
                ' checked against the image table under the same conditions before it replaces the
                ' old key.
                If value Is Nothing OrElse value = 0 Then value = Nothing
                Dim hasChanged As Boolean = False
                value = Me.PropertyModify("docimgno", value)
                If value Is Nothing Then
                    If _docimgno IsNot Nothing Then hasChanged = True
                ElseIf Not value.Equals(_docimgno) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Document_Image)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Emp_Leave_Unpaid_Image]", value))
                        End If
                    End If
                    ' Dropping _Docimg here is what makes Docimg refetch for the new key instead
                    ' of returning the old image.
                    _Docimg = Nothing
                    _docimgno = value
                    Me.PropertyHasChanged("docimgno")
                End If
            End Set
        End Property

        Private _Docimg As Global.melredor.Common.C_Document_Image = Nothing
        <System.ComponentModel.Browsable(True), System.Runtime.Serialization.IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Docimg() As Global.melredor.Common.C_Document_Image
            Get
                ' Same lazy path as Unpaidleave: a null key gives Nothing, and a missing object is
                ' loaded in auto-load mode or raises an exception otherwise.
                If Me._docimgno Is Nothing Then Return Nothing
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

        Public ReadOnly Property docimgno_NiceID() As String
            Get
                ' Nothing when no image is linked, otherwise the key as text.
                If Not Me.docimgno Is Nothing Then
                    Return Me.docimgno.ToString
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Function isloadedDocimg() As Boolean
            If _Docimg Is Nothing Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Key is kept; only the cached image is released.
        ''' </summary>
        Public Sub unloadDocimg()
            _Docimg = Nothing
        End Sub

        Public Sub loadDocimg(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim lddx As MelreDorContext = _ddx
            ' Quiet return without a context under auto-load, exception otherwise, matching
            ' loadUnpaidleave.
            If lddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - " & "loadDocimg")
            End If
            If _docimgno Is Nothing Then
                _Docimg = Nothing
            Else
                If _Docimg IsNot Nothing Then
                    ' The cached image is read through the C_Document_Image class in the DD.Common
                    ' namespace to reach its __primarykey, which is then compared with _docimgno.
                    If reload = False AndAlso _Docimg IsNot Nothing AndAlso CType(_Docimg, Global.melredor.DD.Common.C_Document_Image).__primarykey = _docimgno Then
                        Return
                    End If
                End If
                If cached Then
                    ' cached picks LoadCached over Load; reload has already decided above that a
                    ' fetch is needed.
                    _Docimg = lddx.LoadCached(Of Global.melredor.Common.C_Document_Image)(_docimgno)
                Else
                    _Docimg = lddx.Load(Of Global.melredor.Common.C_Document_Image)(_docimgno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Image counterpart of setUnpaidleave. It stores ob, takes the key through the same
        ''' DD.Common cast and notifies under docimgno only when the key actually changes.
        ''' </summary>
        Public Sub setDocimg(ByVal ob As Global.melredor.Common.C_Document_Image)
            Dim haschanged As Boolean
            If Me.isloadedDocimg Then
                haschanged = If(Me.Docimg Is ob, False, True)
            Else
                haschanged = True
            End If
            _Docimg = ob
            If ob Is Nothing Then
                _docimgno = Nothing
            Else
                ' Same reset as for unpaid leave: an object whose key equals the stored key sets
                ' haschanged back to False.
                If _docimgno IsNot Nothing AndAlso _docimgno = CType(ob, Global.melredor.DD.Common.C_Document_Image).__primarykey Then
                    haschanged = False
                Else
                    _docimgno = Convert.ToInt32(CType(ob, Global.melredor.DD.Common.C_Document_Image).__primarykey)
                    haschanged = True
                End If
            End If
            If haschanged Then Me.PropertyHasChanged("docimgno")
        End Sub

#Region "Serialization Bloat"
        ''' <summary>
        ''' Name-to-type map passed to DDbase.SanitizeDictionary. Besides the three stored columns
        ''' it also lists the navigation names Unpaidleave and Docimg.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(3)
            dict("unpaidleaveimageno") = GetType(Integer)
            dict("unpaidleaveno") = GetType(System.Nullable(Of Integer))
            dict("Unpaidleave") = GetType(System.Nullable(Of Integer))
            dict("docimgno") = GetType(System.Nullable(Of Integer))
            dict("Docimg") = GetType(System.Nullable(Of Integer))
            Return dict
        End Function

        ''' <summary>
        ''' Lets callers clean a dictionary against this class's field map. _FromDictionary uses it
        ''' when sanitize is True.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Loads state from a name/value map by writing the backing fields directly. No
        ''' PropertyModify, notification or existence check runs, and cached linked objects are left
        ''' as they were. A key absent from dict leaves its field untouched.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("unpaidleaveimageno", val) Then
                If val Is DBNull.Value Then
                    Me._unpaidleaveimageno = 0
                Else
                    ' Under Option Strict Off the Object is converted to Integer at run time; a
                    ' value that cannot be converted throws here.
                    Me._unpaidleaveimageno = val
                End If
            End If
            If dict.TryGetValue("unpaidleaveno", val) Then
                If val Is DBNull.Value Then
                    Me._unpaidleaveno = Nothing
                Else
                    ' Unlike the setter, a stored 0 is kept as 0 here rather than turned into
                    ' Nothing.
                    Me._unpaidleaveno = val
                End If
            End If
            If dict.TryGetValue("docimgno", val) Then
                If val Is DBNull.Value Then
                    Me._docimgno = Nothing
                Else
                    Me._docimgno = val
                End If
            End If
        End Sub

        ''' <summary>
        ''' Emits only the three stored columns. A null link comes out as Nothing, not DBNull, and
        ''' cached objects are not included.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(3)
            dict("unpaidleaveimageno") = _unpaidleaveimageno
            dict("unpaidleaveno") = _unpaidleaveno
            dict("docimgno") = _docimgno
            Return dict
        End Function

#End Region


        ''' <summary>
        ''' Reads the current row using colidx, which maps column names to reader ordinals. A column
        ''' absent from colidx is skipped, so a partial select leaves that field as it was. Like
        ''' _FromDictionary, this bypasses setters and notifications.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx As Int32 = 0
            If colidx.TryGetValue("unpaidleaveimageno", idx) Then
                ' DBNull is screened first because IDataReader.GetInt32 throws on a null column. A
                ' null key reads as 0 and a null link reads as Nothing.
                If reader.IsDBNull(idx) Then
                    Me._unpaidleaveimageno = 0
                Else
                    Me._unpaidleaveimageno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("unpaidleaveno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._unpaidleaveno = Nothing
                Else
                    Me._unpaidleaveno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("docimgno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._docimgno = Nothing
                Else
                    Me._docimgno = reader.GetInt32(idx)
                End If
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Record with an integer key, four length-limited strings and one decimal percentage. Every
    ''' string setter truncates before PropertyModify runs.
    ''' </summary>
    <Serializable()> <System.Runtime.Serialization.DataContract()> Public Class Emp_Medicalfund
        Inherits DDbase

        <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
            Get
                Return "EMP_MEDICALFUND"
            End Get
        End Property

        ''' <summary>
        ''' Key access goes through medicalfundno, so it gets the same PropertyModify and
        ''' notification handling.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides Property __primarykey() As Object
            Get
                Return medicalfundno
            End Get
            Set(ByVal value As Object)
                medicalfundno = value
            End Set
        End Property

        <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "medicalfundno"
            End Get
        End Property

        Public ReadOnly Property medicalfundno_NiceID() As String
            Get
                Return medicalfundno.ToString
            End Get
        End Property
        Private _medicalfundno As Integer
        <System.Runtime.Serialization.DataMember()> Public Overridable Property medicalfundno() As Integer
            Get
                Return _medicalfundno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                value = Me.PropertyModify("medicalfundno", value)
                If _medicalfundno <> value Then hasChanged = True
                If hasChanged Then
                    _medicalfundno = value
                    Me.PropertyHasChanged("medicalfundno")
                End If
            End Set
        End Property

        Private _contacts As String
        <System.Runtime.Serialization.DataMember()> Public Overridable Property contacts() As String
            Get
                Return _contacts
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' A value over 255 characters keeps its first 255, so a 300-character input stores
                ' 255. It counts as changed even if that prefix equals the stored text, so
                ' PropertyHasChanged still fires.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    hasChanged = True
                End If
                value = Me.PropertyModify("contacts", value)
                If value Is Nothing Then
                    If _contacts IsNot Nothing Then hasChanged = True
                ElseIf Not value.Equals(_contacts) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _contacts = value
                    Me.PropertyHasChanged("contacts")
                End If
            End Set
        End Property

        Private _medicalfund As String
        <System.Runtime.Serialization.DataMember()> Public Overridable Property medicalfund() As String
            Get
                Return _medicalfund
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' Narrower limit here: a 160-character value is cut to its first 150.
                If value IsNot Nothing AndAlso value.Length > 150 Then
                    value = value.Substring(0, 150)
                    hasChanged = True
                End If
                value = Me.PropertyModify("medicalfund", value)
                If value Is Nothing Then
                    If _medicalfund IsNot Nothing Then hasChanged = True
                ElseIf Not value.Equals(_medicalfund) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _medicalfund = value
                    Me.PropertyHasChanged("medicalfund")
                End If
            End Set
        End Property

        Private _nota As String
        <System.Runtime.Serialization.DataMember()> Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The note field uses the 255-character limit with the same forced notification on
                ' truncation.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    hasChanged = True
                End If
                value = Me.PropertyModify("nota", value)
                If value Is Nothing Then
                    If _nota IsNot Nothing Then hasChanged = True
                ElseIf Not value.Equals(_nota) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _nota = value
                    Me.PropertyHasChanged("nota")
                End If
            End Set
        End Property

        Private _percentage As Decimal
        <System.Runtime.Serialization.DataMember()> Public Overridable Property percentage() As Decimal
            Get
                Return _percentage
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' The decimal is clamped into the range that MaxValuePrecisionScale and
                ' MinValuePrecisionScale give for precision 12, scale 2. While an attached context
                ' is loading, the raw value is kept; with no context, the clamp always applies.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = Me.PropertyModify("percentage", value)
                ' Decimal equality ignores trailing zeros, so writing 1.50 over 1.5 raises no
                ' notification.
                If _percentage <> value Then hasChanged = True
                If hasChanged Then
                    _percentage = value
                    Me.PropertyHasChanged("percentage")
                End If
            End Set
        End Property

        Private _telnumbers As String
        <System.Runtime.Serialization.DataMember()> Public Overridable Property telnumbers() As String
            Get
                Return _telnumbers
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' Phone numbers share the 255-character cut and its notification rule.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    hasChanged = True
                End If
                value = Me.PropertyModify("telnumbers", value)
                If value Is Nothing Then
                    If _telnumbers IsNot Nothing Then hasChanged = True
                ElseIf Not value.Equals(_telnumbers) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _telnumbers = value
                    Me.PropertyHasChanged("telnumbers")
                End If
            End Set
        End Property

#Region "Serialization Bloat"
        ''' <summary>
        ''' Type map for sanitizing input: the integer key, four strings and the decimal.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(6)
            dict("medicalfundno") = GetType(Integer)
            dict("contacts") = GetType(String)
            dict("medicalfund") = GetType(String)
            dict("nota") = GetType(String)
            dict("percentage") = GetType(Decimal)
            dict("telnumbers") = GetType(String)
            Return dict
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Direct field load with no truncation or clamping. A string longer than its column limit
        ''' is stored as given until a setter next writes it.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("medicalfundno", val) Then
                If val Is DBNull.Value Then
                    Me._medicalfundno = 0
                Else
                    Me._medicalfundno = val
                End If
            End If
            If dict.TryGetValue("contacts", val) Then
                If val Is DBNull.Value Then
                    Me._contacts = Nothing
                Else
                    Me._contacts = val
                End If
            End If
            If dict.TryGetValue("medicalfund", val) Then
                If val Is DBNull.Value Then
                    Me._medicalfund = Nothing
                Else
                    Me._medicalfund = val
                End If
            End If
            If dict.TryGetValue("nota", val) Then
                If val Is DBNull.Value Then
                    Me._nota = Nothing
                Else
                    Me._nota = val
                End If
            End If
            If dict.TryGetValue("percentage", val) Then
                If val Is DBNull.Value Then
                    ' Assigning Nothing to a Decimal stores 0, so a DBNull percentage reads back
                    ' as 0 rather than as a missing value.
                    Me._percentage = Nothing
                Else
                    Me._percentage = val
                End If
            End If
            If dict.TryGetValue("telnumbers", val) Then
                If val Is DBNull.Value Then
                    Me._telnumbers = Nothing
                Else
                    Me._telnumbers = val
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns all six columns from the backing fields; percentage is always a number here,
        ''' never Nothing.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(6)
            dict("medicalfundno") = _medicalfundno
            dict("contacts") = _contacts
            dict("medicalfund") = _medicalfund
            dict("nota") = _nota
            dict("percentage") = _percentage
            dict("telnumbers") = _telnumbers
            Return dict
        End Function

#End Region


        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx As Int32 = 0
            If colidx.TryGetValue("medicalfundno", idx) Then
                ' A null key column reads as 0; a null string column reads as Nothing.
                If reader.IsDBNull(idx) Then
                    Me._medicalfundno = 0
                Else
                    Me._medicalfundno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("contacts", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._contacts = Nothing
                Else
                    Me._contacts = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("medicalfund", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._medicalfund = Nothing
                Else
                    Me._medicalfund = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("nota", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._nota = Nothing
                Else
                    Me._nota = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("percentage", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._percentage = Nothing
                Else
                    ' Only the upper bound is applied on read. Math.Min caps the stored value at
                    ' MaxValuePrecisionScale(12, 2), while a value below the minimum passes
                    ' through unchanged.
                    Me._percentage = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("telnumbers", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._telnumbers = Nothing
                Else
                    Me._telnumbers = reader.GetString(idx)
                End If
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Record of an integer key and two strings, nature at 150 characters and nota at 255. It uses
    ''' the same setter, dictionary and reader patterns as Emp_Medicalfund.
    ''' </summary>
    <Serializable()> <System.Runtime.Serialization.DataContract()> Public Class Emp_Nature
        Inherits DDbase

        <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
            Get
                Return "EMP_NATURE"
            End Get
        End Property

        ''' <summary>
        ''' Key access routed through natureno and its change tracking.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides Property __primarykey() As Object
            Get
                Return natureno
            End Get
            Set(ByVal value As Object)
                natureno = value
            End Set
        End Property

        <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "natureno"
            End Get
        End Property

        Public ReadOnly Property natureno_NiceID() As String
            Get
                Return natureno.ToString
            End Get
        End Property
        Private _natureno As Integer
        <System.Runtime.Serialization.DataMember()> Public Overridable Property natureno() As Integer
            Get
                Return _natureno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' PropertyModify may replace the key before the comparison, so only the final
                ' value decides whether natureno is reported changed.
                value = Me.PropertyModify("natureno", value)
                If _natureno <> value Then hasChanged = True
                If hasChanged Then
                    _natureno = value
                    Me.PropertyHasChanged("natureno")
                End If
            End Set
        End Property

        Private _nature As String
        <System.Runtime.Serialization.DataMember()> Public Overridable Property nature() As String
            Get
                Return _nature
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' A 200-character value keeps its first 150 and always notifies, even when that
                ' prefix matches the current text.
                If value IsNot Nothing AndAlso value.Length > 150 Then
                    value = value.Substring(0, 150)
                    hasChanged = True
                End If
                value = Me.PropertyModify("nature", value)
                If value Is Nothing Then
                    If _nature IsNot Nothing Then hasChanged = True
                ElseIf Not value.Equals(_nature) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _nature = value
                    Me.PropertyHasChanged("nature")
                End If
            End Set
        End Property

        Private _nota As String
        <System.Runtime.Serialization.DataMember()> Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' 255-character limit, as in the medical fund note.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    hasChanged = True
                End If
                value = Me.PropertyModify("nota", value)
                If value Is Nothing Then
                    If _nota IsNot Nothing Then hasChanged = True
                ElseIf Not value.Equals(_nota) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _nota = value
                    Me.PropertyHasChanged("nota")
                End If
            End Set
        End Property

#Region "Serialization Bloat"
        ''' <summary>
        ''' Type map of the three columns for SanitizeDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(3)
            dict("natureno") = GetType(Integer)
            dict("nature") = GetType(String)
            dict("nota") = GetType(String)
            Return dict
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Writes fields directly from the map. DBNull gives 0 for the key and Nothing for the
        ''' strings, and a missing key leaves its field unchanged.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("natureno", val) Then
                If val Is DBNull.Value Then
                    Me._natureno = 0
                Else
                    Me._natureno = val
                End If
            End If
            If dict.TryGetValue("nature", val) Then
                If val Is DBNull.Value Then
                    Me._nature = Nothing
                Else
                    Me._nature = val
                End If
            End If
            If dict.TryGetValue("nota", val) Then
                If val Is DBNull.Value Then
                    Me._nota = Nothing
                Else
                    Me._nota = val
                End If
            End If
        End Sub

        ''' <summary>
        ''' Snapshot of the three stored columns under their column names.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(3)
            dict("natureno") = _natureno
            dict("nature") = _nature
            dict("nota") = _nota
            Return dict
        End Function

#End Region


        ''' <summary>
        ''' Reads natureno, nature and nota by ordinal from colidx, skipping absent columns and
        ''' mapping DBNull before GetInt32 or GetString would throw.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx As Int32 = 0
            If colidx.TryGetValue("natureno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._natureno = 0
                Else
                    Me._natureno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("nature", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._nature = Nothing
                Else
                    ' Text read from the database is not truncated here, so it can exceed 150
                    ' characters if the column allows it.
                    Me._nature = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("nota", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._nota = Nothing
                Else
                    Me._nota = reader.GetString(idx)
                End If
            End If
        End Sub
    End Class
End Namespace
