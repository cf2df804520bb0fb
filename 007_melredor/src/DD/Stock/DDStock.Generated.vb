' Two data-record classes map rows of the STOCK_TAKE_IMAGE and STOCK_TAKE_SECTION tables onto
' objects derived from DDbase, each keyed by an integer column. Each column has a backing field
' and a property. The property's setter passes the value through PropertyModify, compares it with
' the stored value and raises PropertyHasChanged only on a real change. Nullable foreign keys turn
' 0 into Nothing and can be checked for existence through the attached MelreDorContext. Each
' foreign key has a lazily loaded related object with load, unload, isloaded and set methods that
' keep the object and the key in step, while _FromDictionary and _FromSQLReader fill backing
' fields directly and _ToDictionary emits them by column name.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports melredor.Common

Namespace DD.Stock

''' <summary>
''' Record for one STOCK_TAKE_IMAGE row, linking a stock take to a document image through two
''' nullable foreign keys.
''' </summary>
<Serializable>
<DataContract>
Public Class Stock_Take_Image
    Inherits DDbase

    ''' <summary>
    ''' Fields start at their defaults: key 0 and foreign keys Nothing. They stay that way until
    ''' setters, _FromDictionary or _FromSQLReader fill them.
    ''' </summary>
    Public Sub New()
        ' For Construction of Custom Classes
    End Sub
#Region "Declarations"

#Region "base"
    ''' <summary>
    ''' Table name the DDbase layer uses for this record.
    ''' </summary>
    <IgnoreDataMember> Overrides ReadOnly Property __table() As String
        Get
            Return "STOCK_TAKE_IMAGE"
        End Get
    End Property

    ''' <summary>
    ''' The setter goes through the stakeimageno property, so PropertyModify and change notification
    ''' apply. CInt throws if the object cannot be converted to an integer.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey() As Object
        Get
            Return stakeimageno
        End Get
        Set(value As Object)
            stakeimageno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Column name that pairs with __primarykey.
    ''' </summary>
    <IgnoreDataMember> Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "stakeimageno"
        End Get
    End Property

    ''' <summary>
    ''' Unlike the foreign-key NiceID properties, this never returns Nothing, so an unsaved record
    ''' gives "0".
    ''' </summary>
    Public ReadOnly Property stakeimageno_NiceID() As String
        Get
            Return stakeimageno.ToString()
        End Get
    End Property

#End Region

    Dim _stakeimageno As Int32
    <DataMember>
    Public Overridable Property stakeimageno() As Int32
        Set(value As Int32)
            Dim _changed As Boolean = False
            ' PropertyModify may replace the incoming value. The result, not the caller's value,
            ' is what gets compared and stored.
            Dim _newvalue As Int32 = CInt(PropertyModify("stakeimageno", value))
            value = CInt(_newvalue)
            ' Assigning the value already held stores nothing and raises no notification.
            If _stakeimageno <> value Then
                _changed = True
            End If

            If _changed Then
                _stakeimageno = value
                PropertyHasChanged("stakeimageno")
            End If
        End Set
        Get
            Return _stakeimageno
        End Get
    End Property

    Dim _takeno As Int32?
    <DataMember>
    Public Overridable Property takeno() As Int32?
        Set(value As Int32?)
            Dim _changed As Boolean = False
            ' A zero key means no key. When value is already Nothing, comparing it with 0 yields
            ' Nothing, which If treats as False, so a null stays null.
            If value = 0 Then value = Nothing
            Dim _newvalue As Int32? = CType(PropertyModify("takeno", value), Int32?)
            value = _newvalue
            ' A change is detected in both directions: a non-null value that differs from the
            ' stored one, or clearing a key that was set.
            If Not value Is Nothing Then
                If Not value.Equals(_takeno) Then
                    _changed = True
                End If
            ElseIf Not _takeno Is Nothing Then
                _changed = True
            End If

            If _changed Then
                ' The existence check runs only when a context is attached, the new key is
                ' non-null, the context is not loading and __checkForeignExists is set; And
                ' evaluates both sides. A failed check throws before any field changes, so the old
                ' key and cached object remain.
                If _ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Stock.Stock_Take)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_TAKE #{0} Does Not Exist In Database [Stock_Take_Image]", value))
                    End If
                End If
                ' Dropping the cached Stock_Take makes the next Take access load the object for
                ' the new key.
                _Take = Nothing
                _takeno = value
                PropertyHasChanged("takeno")
            End If
        End Set
        Get
            Return _takeno
        End Get
    End Property

    ''' <summary>
    ''' Cached related object for takeno. It is left out of data-contract and JSON output, so only
    ''' the key is serialized.
    ''' </summary>
    Dim _Take As melredor.Stock.Stock_Take = Nothing
    <Browsable(True)>
    <IgnoreDataMember>
    <JsonIgnore>
    Public Overridable ReadOnly Property Take() As melredor.Stock.Stock_Take
        Get
            ' No key means no related object, and the context is not consulted.
            If Not _takeno.HasValue Then
                Return Nothing
            End If
            ' With __AutoLoad on, loadTake can still leave _Take as Nothing, for example when no
            ' context is attached. Callers can therefore get Nothing here even when takeno has a
            ' value.
            If _Take Is Nothing Then
                If __AutoLoad Then
                    loadTake()
                Else
                    Throw New Exception("Attempted to access Take before calling loadTake [STOCK_TAKE]")
                End If
            End If
            Return _Take
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing rather than an empty string when there is no key.
    ''' </summary>
    Public ReadOnly Property takeno_NiceID() As String
        Get
            If Not takeno.HasValue Then
                Return Nothing
            End If
            Return takeno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' True only while an object is held. It never triggers a load, unlike reading Take.
    ''' </summary>
    Public Function isloadedTake() As Boolean
        If _Take Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadTake()
        _Take = Nothing
    End Sub

    ''' <summary>
    ''' Loads the Stock_Take for _takeno. With no context it returns silently under __AutoLoad and
    ''' throws otherwise. reload forces a fresh load, and cached picks LoadCached over Load.
    ''' </summary>
    Public Sub loadTake(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadTake")
            End If
        End If
        ' Clearing the object when the key is empty keeps the object and the key consistent.
        If Not _takeno.HasValue Then
            _Take = Nothing
            Exit Sub
        End If
        ' The load is skipped when reload is False and the held object already has the current
        ' key. If the held object's key differs, for example after _FromDictionary changed the
        ' field, the code falls through and loads again.
        If Not _Take Is Nothing Then
            If reload = False Then
                If _Take Is Nothing OrElse _Take.__primarykey = _takeno Then Exit Sub
            End If
        End If

        If cached Then
            _Take = ddx.LoadCached(Of melredor.Stock.Stock_Take)(_takeno)
        Else
            _Take = ddx.Load(Of melredor.Stock.Stock_Take)(_takeno)
        End If
    End Sub

    ''' <summary>
    ''' Assigns the related object and derives takeno from its key without going through the takeno
    ''' setter. PropertyModify and the existence check therefore do not run, and PropertyHasChanged
    ''' is raised directly.
    ''' </summary>
    Public Sub setTake(ob As melredor.Stock.Stock_Take)
        Dim changed As Boolean
        ' First guess at a change: a different instance from the one held, or nothing held at all.
        If isloadedTake() Then
            If Take IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Take = ob
        ' Passing Nothing clears the key. Notification then depends only on the first guess, so
        ' clearing while nothing is loaded still raises it.
        If ob Is Nothing Then
            _takeno = Nothing
        Else
            ' The same key counts as no change, even for a different instance. Example: _takeno =
            ' 7 and ob key 7 gives changed False; ob key 9 stores 9 and raises takeno.
            If Not _takeno Is Nothing AndAlso _takeno = ob.__primarykey Then
                changed = False
            Else
                ' Convert.ToInt32 throws if the object's key cannot be converted to an integer.
                _takeno = System.Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("takeno")
        End If
    End Sub

    ''' <summary>
    ''' Nullable key into C_DOCUMENT_IMAGE. Its setter, lazy accessor and helpers follow the same
    ''' rules as takeno and Take.
    ''' </summary>
    Dim _docimgno As Int32?
    <DataMember>
    Public Overridable Property docimgno() As Int32?
        Set(value As Int32?)
            Dim _changed As Boolean = False
            If value = 0 Then value = Nothing
            Dim _newvalue As Int32? = CType(PropertyModify("docimgno", value), Int32?)
            value = _newvalue
            If Not value Is Nothing Then
                If Not value.Equals(_docimgno) Then
                    _changed = True
                End If
            ElseIf Not _docimgno Is Nothing Then
                _changed = True
            End If

            If _changed Then
                ' Same guard as for takeno; here existence is checked against C_Document_Image
                ' before anything is stored.
                If _ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of C_Document_Image)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Stock_Take_Image]", value))
                    End If
                End If
                ' Clearing the cached image makes Docimg load the row that matches the new key.
                _Docimg = Nothing
                _docimgno = value
                PropertyHasChanged("docimgno")
            End If
        End Set
        Get
            Return _docimgno
        End Get
    End Property

    ''' <summary>
    ''' Cached C_Document_Image for docimgno. It is never serialized; only docimgno travels.
    ''' </summary>
    Dim _Docimg As C_Document_Image = Nothing
    <JsonIgnore>
    <IgnoreDataMember>
    <Browsable(True)>
    Public Overridable ReadOnly Property Docimg() As C_Document_Image
        Get
            If Not _docimgno.HasValue Then
                Return Nothing
            End If
            ' Throws when __AutoLoad is off and loadDocimg has not been called, so manual-load
            ' callers must load first.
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
            If Not docimgno.HasValue Then
                Return Nothing
            End If
            Return docimgno.ToString()
        End Get
    End Property

    Public Function isloadedDocimg() As Boolean
        If _Docimg Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadDocimg()
        _Docimg = Nothing
    End Sub

    ''' <summary>
    ''' Same load rules as loadTake: silent exit or exception without a context, skip when the held
    ''' key matches, and a cached or direct load otherwise.
    ''' </summary>
    Public Sub loadDocimg(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadDocimg")
            End If
        End If
        If Not _docimgno.HasValue Then
            _Docimg = Nothing
            Exit Sub
        End If
        If Not _Docimg Is Nothing Then
            If reload = False Then
                If _Docimg Is Nothing OrElse _Docimg.__primarykey = _docimgno Then Exit Sub
            End If
        End If

        If cached Then
            _Docimg = ddx.LoadCached(Of C_Document_Image)(_docimgno)
        Else
            _Docimg = ddx.Load(Of C_Document_Image)(_docimgno)
        End If
    End Sub

    ''' <summary>
    ''' Same pairing rules as setTake. The key comes from ob.__primarykey, and notification is
    ''' suppressed when the key is unchanged.
    ''' </summary>
    Public Sub setDocimg(ob As C_Document_Image)
        Dim changed As Boolean
        If isloadedDocimg() Then
            If Docimg IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Docimg = ob
        If ob Is Nothing Then
            _docimgno = Nothing
        Else
            ' Example: _docimgno = 12 and an image whose key is 12 raise no notification, even if
            ' a different instance was held before.
            If Not _docimgno Is Nothing AndAlso _docimgno = ob.__primarykey Then
                changed = False
            Else
                _docimgno = System.Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("docimgno")
        End If
    End Sub

#End Region

#Region "Serialization"
    ''' <summary>
    ''' Builds the name-to-type map passed to SanitizeDictionary. Besides the three columns, it
    ''' lists the navigation names Take and Docimg typed as Int32?. A new map is built on every
    ''' call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fieldTypes As New Dictionary(Of String, Type)(3)
        fieldTypes("stakeimageno") = GetType(Int32)
        fieldTypes("takeno") = GetType(Int32?)
        fieldTypes("Take") = GetType(Int32?)
        fieldTypes("docimgno") = GetType(Int32?)
        fieldTypes("Docimg") = GetType(Int32?)
        Return fieldTypes
    End Function

    ''' <summary>
    ''' Runs an incoming dictionary through the base SanitizeDictionary with this class's field
    ''' types.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly, so PropertyModify, notifications, the zero-to-null rule and
    ''' existence checks are all skipped, and cached related objects are kept. Keys missing from
    ''' dict leave their fields unchanged.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim oval As Object = Nothing
        If dict.TryGetValue("stakeimageno", oval) Then
            ' DBNull resets the field. For the non-nullable key, Nothing becomes 0.
            If TypeOf oval Is DBNull Then
                _stakeimageno = Nothing
            Else
                _stakeimageno = CType(oval, Int32)
            End If
        End If
        If dict.TryGetValue("takeno", oval) Then
            If TypeOf oval Is DBNull Then
                _takeno = Nothing
            Else
                ' Example: {"takeno": 0} stores 0 here, whereas the takeno setter would have
                ' stored Nothing.
                _takeno = CType(oval, Int32?)
            End If
        End If
        If dict.TryGetValue("docimgno", oval) Then
            If TypeOf oval Is DBNull Then
                _docimgno = Nothing
            Else
                _docimgno = CType(oval, Int32?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits only the column fields, never the related objects. Empty keys are stored as Nothing,
    ''' not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(3)
        dict("stakeimageno") = _stakeimageno
        dict("takeno") = _takeno
        dict("docimgno") = _docimgno
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column missing from it leaves its field
    ''' unchanged, so a partial select fills only the columns it read.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Int32))
        Dim idx As Int32 = 0
        If colidx.TryGetValue("stakeimageno", idx) Then
            ' SQL NULL becomes Nothing, which is 0 for this non-nullable key.
            If reader.IsDBNull(idx) Then
                _stakeimageno = Nothing
            Else
                _stakeimageno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("takeno", idx) Then
            If reader.IsDBNull(idx) Then
                _takeno = Nothing
            Else
                _takeno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("docimgno", idx) Then
            If reader.IsDBNull(idx) Then
                _docimgno = Nothing
            Else
                _docimgno = reader.GetInt32(idx)
            End If
        End If
    End Sub
#End Region

End Class

''' <summary>
''' Record for one STOCK_TAKE_SECTION row: a described section of a stock take, optionally assigned
''' to an employee.
''' </summary>
<Serializable>
<DataContract>
Public Class Stock_Take_Section
    Inherits DDbase

    Public Sub New()
        ' For Construction of Custom Classes
    End Sub
#Region "Declarations"

#Region "base"
    <IgnoreDataMember> Overrides ReadOnly Property __table() As String
        Get
            Return "STOCK_TAKE_SECTION"
        End Get
    End Property

    ''' <summary>
    ''' As in the image record, the setter runs through sectionno, so modification hooks and
    ''' notification apply.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey() As Object
        Get
            Return sectionno
        End Get
        Set(value As Object)
            sectionno = CInt(value)
        End Set
    End Property

    <IgnoreDataMember> Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "sectionno"
        End Get
    End Property

    ''' <summary>
    ''' Always returns text, "0" before a key is assigned.
    ''' </summary>
    Public ReadOnly Property sectionno_NiceID() As String
        Get
            Return sectionno.ToString()
        End Get
    End Property

#End Region

    Dim _sectionno As Int32
    <DataMember>
    Public Overridable Property sectionno() As Int32
        Set(value As Int32)
            Dim _changed As Boolean = False
            ' The PropertyModify result is what gets compared and stored, and notification fires
            ' only when it differs.
            Dim _newvalue As Int32 = CInt(PropertyModify("sectionno", value))
            value = CInt(_newvalue)
            If _sectionno <> value Then
                _changed = True
            End If

            If _changed Then
                _sectionno = value
                PropertyHasChanged("sectionno")
            End If
        End Set
        Get
            Return _sectionno
        End Get
    End Property

    Dim _takeno As Int32?
    <DataMember>
    Public Overridable Property takeno() As Int32?
        Set(value As Int32?)
            Dim _changed As Boolean = False
            ' Same zero-to-null rule as the image record's takeno, so 0 and Nothing both mean no
            ' stock take.
            If value = 0 Then value = Nothing
            Dim _newvalue As Int32? = CType(PropertyModify("takeno", value), Int32?)
            value = _newvalue
            If Not value Is Nothing Then
                If Not value.Equals(_takeno) Then
                    _changed = True
                End If
            ElseIf Not _takeno Is Nothing Then
                _changed = True
            End If

            If _changed Then
                ' Validates against STOCK_TAKE only under the same conditions as elsewhere. A
                ' missing row throws DatabaseNotFoundException and leaves the old key in place.
                If _ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Stock.Stock_Take)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_TAKE #{0} Does Not Exist In Database [Stock_Take_Section]", value))
                    End If
                End If
                ' Forgets the previously loaded Stock_Take so it cannot disagree with the new key.
                _Take = Nothing
                _takeno = value
                PropertyHasChanged("takeno")
            End If
        End Set
        Get
            Return _takeno
        End Get
    End Property

    ''' <summary>
    ''' Lazily loaded Stock_Take for this section. It is not serialized.
    ''' </summary>
    Dim _Take As melredor.Stock.Stock_Take = Nothing
    <IgnoreDataMember>
    <JsonIgnore>
    <Browsable(True)>
    Public Overridable ReadOnly Property Take() As melredor.Stock.Stock_Take
        Get
            If Not _takeno.HasValue Then
                Return Nothing
            End If
            ' Under __AutoLoad the missing object is fetched on first access; otherwise access
            ' before loadTake throws.
            If _Take Is Nothing Then
                If __AutoLoad Then
                    loadTake()
                Else
                    Throw New Exception("Attempted to access Take before calling loadTake [STOCK_TAKE]")
                End If
            End If
            Return _Take
        End Get
    End Property

    Public ReadOnly Property takeno_NiceID() As String
        Get
            If Not takeno.HasValue Then
                Return Nothing
            End If
            Return takeno.ToString()
        End Get
    End Property

    Public Function isloadedTake() As Boolean
        If _Take Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadTake()
        _Take = Nothing
    End Sub

    ''' <summary>
    ''' Loads the section's Stock_Take following the same context, skip and cached rules as the
    ''' image record.
    ''' </summary>
    Public Sub loadTake(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadTake")
            End If
        End If
        If Not _takeno.HasValue Then
            _Take = Nothing
            Exit Sub
        End If
        ' A held object whose key still matches is reused unless reload is True.
        If Not _Take Is Nothing Then
            If reload = False Then
                If _Take Is Nothing OrElse _Take.__primarykey = _takeno Then Exit Sub
            End If
        End If

        If cached Then
            _Take = ddx.LoadCached(Of melredor.Stock.Stock_Take)(_takeno)
        Else
            _Take = ddx.Load(Of melredor.Stock.Stock_Take)(_takeno)
        End If
    End Sub

    ''' <summary>
    ''' Sets the object and derives takeno from it directly, without the setter's modification hook
    ''' or existence check.
    ''' </summary>
    Public Sub setTake(ob As melredor.Stock.Stock_Take)
        Dim changed As Boolean
        If isloadedTake() Then
            If Take IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Take = ob
        If ob Is Nothing Then
            _takeno = Nothing
        Else
            ' Example: _takeno = 3 and ob key 3 gives no notification; ob key 4 stores 4 and
            ' raises takeno.
            If Not _takeno Is Nothing AndAlso _takeno = ob.__primarykey Then
                changed = False
            Else
                _takeno = System.Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("takeno")
        End If
    End Sub

    ''' <summary>
    ''' Free-text section description, limited to 100 characters by its setter.
    ''' </summary>
    Dim _description As String
    <DataMember>
    Public Overridable Property description() As String
        Set(value As String)
            Dim _changed As Boolean = False
            ' Longer strings are cut to their first 100 characters before PropertyModify sees
            ' them, and the cut itself marks a change. Example: a 120-character value whose first
            ' 100 characters equal the stored text still raises PropertyHasChanged.
            If Not value Is Nothing Then
                If value.Length > 100 Then
                    value = value.Substring(0, 100)
                    _changed = True
                End If
            End If
            Dim _newvalue As String = CStr(PropertyModify("description", value))
            value = _newvalue
            ' String.Equals is ordinal and case-sensitive, so "Aisle" replacing "aisle" counts as
            ' a change. Assigning Nothing over stored text also counts.
            If Not value Is Nothing Then
                If Not value.Equals(_description) Then
                    _changed = True
                End If
            ElseIf Not _description Is Nothing Then
                _changed = True
            End If

            If _changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
        Get
            Return _description
        End Get
    End Property

    ''' <summary>
    ''' Nullable key into EMPLOYEES, with the same setter and lazy-load pattern as takeno.
    ''' </summary>
    Dim _employeeno As Int32?
    <DataMember>
    Public Overridable Property employeeno() As Int32?
        Set(value As Int32?)
            Dim _changed As Boolean = False
            ' Zero means no employee assigned.
            If value = 0 Then value = Nothing
            Dim _newvalue As Int32? = CType(PropertyModify("employeeno", value), Int32?)
            value = _newvalue
            If Not value Is Nothing Then
                If Not value.Equals(_employeeno) Then
                    _changed = True
                End If
            ElseIf Not _employeeno Is Nothing Then
                _changed = True
            End If

            If _changed Then
                ' The existence check targets Employees and runs only with a context, a non-null
                ' key, loading off and __checkForeignExists set.
                If _ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stock_Take_Section]", value))
                    End If
                End If
                ' The cached employee is cleared before the key changes, so Employee reloads for
                ' the new key.
                _Employee = Nothing
                _employeeno = value
                PropertyHasChanged("employeeno")
            End If
        End Set
        Get
            Return _employeeno
        End Get
    End Property

    ''' <summary>
    ''' Cached Employees object for employeeno. It is left out of JSON and data-contract output.
    ''' </summary>
    Dim _Employee As melredor.Employee.Employees = Nothing
    <JsonIgnore>
    <IgnoreDataMember>
    <Browsable(True)>
    Public Overridable ReadOnly Property Employee() As melredor.Employee.Employees
        Get
            If Not _employeeno.HasValue Then
                Return Nothing
            End If
            ' A missing object is loaded on demand under __AutoLoad; otherwise access before
            ' loadEmployee throws.
            If _Employee Is Nothing Then
                If __AutoLoad Then
                    loadEmployee()
                Else
                    Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                End If
            End If
            Return _Employee
        End Get
    End Property

    Public ReadOnly Property employeeno_NiceID() As String
        Get
            If Not employeeno.HasValue Then
                Return Nothing
            End If
            Return employeeno.ToString()
        End Get
    End Property

    Public Function isloadedEmployee() As Boolean
        If _Employee Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadEmployee()
        _Employee = Nothing
    End Sub

    ''' <summary>
    ''' Fetches the employee for _employeeno, using the cached or direct context load, and reuses a
    ''' held object whose key still matches unless reload is set.
    ''' </summary>
    Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEmployee")
            End If
        End If
        If Not _employeeno.HasValue Then
            _Employee = Nothing
            Exit Sub
        End If
        If Not _Employee Is Nothing Then
            If reload = False Then
                If _Employee Is Nothing OrElse _Employee.__primarykey = _employeeno Then Exit Sub
            End If
        End If

        If cached Then
            _Employee = ddx.LoadCached(Of melredor.Employee.Employees)(_employeeno)
        Else
            _Employee = ddx.Load(Of melredor.Employee.Employees)(_employeeno)
        End If
    End Sub

    ''' <summary>
    ''' Pairs an Employees object with employeeno without the setter's hook or existence check.
    ''' Passing Nothing clears the key.
    ''' </summary>
    Public Sub setEmployee(ob As melredor.Employee.Employees)
        Dim changed As Boolean
        If isloadedEmployee() Then
            If Employee IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Employee = ob
        If ob Is Nothing Then
            _employeeno = Nothing
        Else
            ' Example: _employeeno = 15 and ob key 15 gives changed False; any other key is
            ' converted, stored and announced.
            If Not _employeeno Is Nothing AndAlso _employeeno = ob.__primarykey Then
                changed = False
            Else
                _employeeno = System.Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("employeeno")
        End If
    End Sub

#End Region

#Region "Serialization"
    ''' <summary>
    ''' Field-type map for SanitizeDictionary. description is typed String, and the navigation names
    ''' Take and Employee are listed as Int32?.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fieldTypes As New Dictionary(Of String, Type)(4)
        fieldTypes("sectionno") = GetType(Int32)
        fieldTypes("takeno") = GetType(Int32?)
        fieldTypes("Take") = GetType(Int32?)
        fieldTypes("description") = GetType(String)
        fieldTypes("employeeno") = GetType(Int32?)
        fieldTypes("Employee") = GetType(Int32?)
        Return fieldTypes
    End Function

    ''' <summary>
    ''' Applies the base sanitizer with this class's field types.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Same direct field assignment as the image record, so description is not cut to 100
    ''' characters here and longer text can be held.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim oval As Object = Nothing
        If dict.TryGetValue("sectionno", oval) Then
            If TypeOf oval Is DBNull Then
                _sectionno = Nothing
            Else
                _sectionno = CType(oval, Int32)
            End If
        End If
        If dict.TryGetValue("takeno", oval) Then
            If TypeOf oval Is DBNull Then
                _takeno = Nothing
            Else
                _takeno = CType(oval, Int32?)
            End If
        End If
        If dict.TryGetValue("description", oval) Then
            If TypeOf oval Is DBNull Then
                _description = Nothing
            Else
                ' A non-DBNull description is converted with CType, so non-string values become
                ' their string form under VB conversion rules.
                _description = CType(oval, String)
            End If
        End If
        If dict.TryGetValue("employeeno", oval) Then
            If TypeOf oval Is DBNull Then
                _employeeno = Nothing
            Else
                _employeeno = CType(oval, Int32?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits the four column fields by name. Related Take and Employee objects are never included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)
        dict("sectionno") = _sectionno
        dict("takeno") = _takeno
        dict("description") = _description
        dict("employeeno") = _employeeno
        Return dict
    End Function

    ''' <summary>
    ''' Reads only the columns present in colidx and writes backing fields without notification or
    ''' truncation.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Int32))
        Dim idx As Int32 = 0
        If colidx.TryGetValue("sectionno", idx) Then
            If reader.IsDBNull(idx) Then
                _sectionno = Nothing
            Else
                _sectionno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("takeno", idx) Then
            If reader.IsDBNull(idx) Then
                _takeno = Nothing
            Else
                _takeno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                ' The description read from the reader is stored as is, without the setter's
                ' 100-character limit.
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("employeeno", idx) Then
            If reader.IsDBNull(idx) Then
                _employeeno = Nothing
            Else
                _employeeno = reader.GetInt32(idx)
            End If
        End If
    End Sub
#End Region

End Class

End Namespace
