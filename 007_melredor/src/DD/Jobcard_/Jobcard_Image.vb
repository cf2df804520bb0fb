' Maps one row of the JOBCARD_IMAGE table, whose integer key is jobcardimageno, and links it to a
' jobcard and a document image through two nullable foreign keys. Each foreign key has a setter
' that turns 0 into no reference, checks through the _ddx context that the target row exists,
' drops the cached related object and reports the change. A matching read-only property loads that
' object lazily through its load method, and a set method takes an object and copies its key. Rows
' come in from a data reader or a dictionary and go out as a dictionary; these three methods work
' on the backing fields directly, so no change is reported.
Imports System.Runtime.Serialization
Imports melredor.DD.Common
Imports Newtonsoft.Json

Namespace DD.Jobcard_
<System.Serializable> _
<DataContract()> _
Public Class Jobcard_Image
    Inherits DDbase

    ''' <summary>
    ''' __table, __primarykey and __pkcolname let the table name, the key value and the key column
    ''' be read and written through the DDbase type.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "JOBCARD_IMAGE"
        End Get
    End Property
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return jobcardimageno
        End Get
        Set(ByVal value As Object)
            ' CInt converts whatever object the caller passes, and the assignment goes through the
            ' jobcardimageno setter, so the change is reported as usual.
            jobcardimageno = CInt(value)
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "jobcardimageno"
        End Get
    End Property
    Public ReadOnly Property jobcardimageno_NiceID As String
        Get
            Return jobcardimageno.ToString()
        End Get
    End Property
    Dim _jobcardimageno As Integer
    <DataMember()> _
     Public Overridable Property jobcardimageno() As Integer
        Get
            Return _jobcardimageno
        End Get
        Set(ByVal Value As Integer)
            Dim __IsChanged As Boolean = False
            ' The value returned by PropertyModify, not the one passed in, is what gets compared
            ' and stored.
            Value = PropertyModify("jobcardimageno", Value)
            ' The value is stored and PropertyHasChanged is called only on a real difference, so
            ' assigning the same key twice reports nothing.
            If _jobcardimageno <> Value Then
                __IsChanged = True
            End If
            If __IsChanged Then
                _jobcardimageno = Value
                PropertyHasChanged("jobcardimageno")
            End If
        End Set
    End Property


    Dim _jobcardno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property jobcardno() As Nullable(Of Integer)
        Get
            Return _jobcardno
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            ' On a Nullable, Value = 0 is true only for an actual 0, so 0 and Nothing both mean no
            ' jobcard; for example, setting 0 over a stored 5 stores Nothing and reports jobcardno
            ' as changed.
            If Value = 0 Then Value = Nothing
            Dim __IsChanged As Boolean = False
            Value = PropertyModify("jobcardno", Value)
            If Value Is Nothing Then
                If _jobcardno IsNot Nothing Then __IsChanged = True
            ElseIf Not Value.Equals(_jobcardno) Then
                __IsChanged = True
            End If
            If __IsChanged Then
                ' The existence check is skipped when there is no context, when the new value is
                ' Nothing, while the context is loading, or when __checkForeignExists is off;
                ' otherwise a key with no JOBCARD row throws before any state changes.
                If Not _ddx Is Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Jobcard_.Jobcard)(Value) Then Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Jobcard_Image]", Value))
                ' Clearing the cached Jobcard keeps it from pointing at the old key; the Jobcard
                ' property then loads the new one on its next access.
                _Jobcard = Nothing
                _jobcardno = Value
                PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property

    Dim _Jobcard As Jobcard = Nothing
    <System.ComponentModel.Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Jobcard() As Global.melredor.Jobcard_.Jobcard
        Get
            ' With no key the property returns Nothing without touching the context; with a key
            ' but nothing loaded it loads on demand when __AutoLoad is set and throws otherwise,
            ' so callers without autoload must call loadJobcard first.
            If Not _jobcardno Is Nothing Then
                If _Jobcard Is Nothing Then
                    If __AutoLoad Then
                        loadJobcard()
                    Else
                        Throw New Exception("Attempted to access Jobcard before calling loadJobcard [" + "JOBCARD" + "]")
                    End If
                End If
                Return _Jobcard
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property jobcardno_NiceID As String
        Get
            If jobcardno Is Nothing Then Return Nothing
            With jobcardno
                Return .ToString()
            End With
        End Get
    End Property
    Public Function isloadedJobcard() As Boolean
        If _Jobcard Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadJobcard()
        _Jobcard = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh load even when the loaded object already matches the key; cached
    ''' chooses LoadCached over Load on the context.
    ''' </summary>
    Public Sub loadJobcard(Optional reload As Boolean = False, Optional cached As Boolean = False)
        With _ddx
            ' Without a context the method throws when autoload is off but returns quietly when it
            ' is on, leaving _Jobcard as it was, so the Jobcard property can return Nothing under
            ' autoload even with a key set.
            If _ddx Is Nothing Then
                If Not __AutoLoad Then
                    Throw New Exception("_ddx DataContext not set - loadJobcard")
                Else
                    Exit Sub
                End If
            End If
            If _jobcardno Is Nothing Then
                _Jobcard = Nothing
            Else
                If _Jobcard IsNot Nothing Then
                    If reload Then GoTo reload
                    ' A loaded object whose key equals _jobcardno is kept; a mismatch, say a
                    ' loaded key of 7 against a _jobcardno of 9, falls through to the load below.
                    If Not (_Jobcard.__primarykey <> _jobcardno) Then Exit Sub
                End If
reload:
                If cached Then
                    _Jobcard = .LoadCached(Of Global.melredor.Jobcard_.Jobcard)(_jobcardno)
                Else
                    _Jobcard = .Load(Of Global.melredor.Jobcard_.Jobcard)(_jobcardno)
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Sets the related object and its key together without going through the jobcardno setter, so
    ''' neither PropertyModify nor the existence check runs.
    ''' </summary>
    Public Sub setJobcard(ByVal ob As Global.melredor.Jobcard_.Jobcard)
        Dim __IsChanged As Boolean
        If isloadedJobcard() Then
            If Jobcard IsNot ob Then __IsChanged = True Else __IsChanged = False
        Else
            __IsChanged = True
        End If
        _Jobcard = ob
        If ob Is Nothing Then
            _jobcardno = Nothing
        ElseIf Not _jobcardno Is Nothing AndAlso _jobcardno = (ob).__primarykey Then
            __IsChanged = False
        Else
            ' Otherwise the key is copied from the object and jobcardno is reported as changed.
            _jobcardno = Convert.ToInt32((ob).__primarykey)
            __IsChanged = True
        End If
        If __IsChanged Then
            PropertyHasChanged("jobcardno")
        End If
    End Sub

    Dim _docimgno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property docimgno() As Nullable(Of Integer)
        Get
            Return _docimgno
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            ' Follows the same rules as the jobcardno setter: 0 becomes Nothing, the
            ' C_DOCUMENT_IMAGE row must exist when the check applies, and the cached Docimg is
            ' dropped.
            If Value = 0 Then Value = Nothing
            Dim __IsChanged As Boolean = False
            Value = PropertyModify("docimgno", Value)
            If Value Is Nothing Then
                If _docimgno IsNot Nothing Then __IsChanged = True
            ElseIf Not Value.Equals(_docimgno) Then
                __IsChanged = True
            End If
            If __IsChanged Then
                If Not _ddx Is Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Document_Image)(Value) Then Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Jobcard_Image]", Value))
                _Docimg = Nothing
                _docimgno = Value
                PropertyHasChanged("docimgno")
            End If
        End Set
    End Property

    Dim _Docimg As C_Document_Image = Nothing
    <System.ComponentModel.Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Docimg() As Global.melredor.Common.C_Document_Image
        Get
            ' Same lazy-load rules as Jobcard: it throws when autoload is off and loadDocimg has
            ' not been called.
            If Not _docimgno Is Nothing Then
                If _Docimg Is Nothing Then
                    If __AutoLoad Then
                        loadDocimg()
                    Else
                        Throw New Exception("Attempted to access Docimg before calling loadDocimg [" + "C_DOCUMENT_IMAGE" + "]")
                    End If
                End If
                Return _Docimg
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property docimgno_NiceID As String
        Get
            If docimgno Is Nothing Then Return Nothing
            With docimgno
                Return .ToString()
            End With
        End Get
    End Property
    Public Function isloadedDocimg() As Boolean
        If _Docimg Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadDocimg()
        _Docimg = Nothing
    End Sub
    ''' <summary>
    ''' Same steps as loadJobcard, run against C_Document_Image.
    ''' </summary>
    Public Sub loadDocimg(Optional reload As Boolean = False, Optional cached As Boolean = False)
        With _ddx
            If _ddx Is Nothing Then
                If Not __AutoLoad Then
                    Throw New Exception("_ddx DataContext not set - loadDocimg")
                Else
                    Exit Sub
                End If
            End If
            If _docimgno Is Nothing Then
                _Docimg = Nothing
            Else
                If _Docimg IsNot Nothing Then
                    If reload Then GoTo reload
                    If Not (_Docimg.__primarykey <> _docimgno) Then Exit Sub
                End If
reload:
                If cached Then
                    _Docimg = .LoadCached(Of Global.melredor.Common.C_Document_Image)(_docimgno)
                Else
                    _Docimg = .Load(Of Global.melredor.Common.C_Document_Image)(_docimgno)
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Like setJobcard, this writes _docimgno directly and reports docimgno only when the key
    ''' actually changes.
    ''' </summary>
    Public Sub setDocimg(ByVal ob As Global.melredor.Common.C_Document_Image)
        Dim __IsChanged As Boolean
        If isloadedDocimg() Then
            If Docimg IsNot ob Then __IsChanged = True Else __IsChanged = False
        Else
            __IsChanged = True
        End If
        _Docimg = ob
        If ob Is Nothing Then
            _docimgno = Nothing
        ElseIf Not _docimgno Is Nothing AndAlso _docimgno = (ob).__primarykey Then
            __IsChanged = False
        Else
            _docimgno = Convert.ToInt32((ob).__primarykey)
            __IsChanged = True
        End If
        If __IsChanged Then
            PropertyHasChanged("docimgno")
        End If
    End Sub

    ''' <summary>
    ''' Maps each field name to its type for SanitizeDictionary; the names Jobcard and Docimg are
    ''' listed with the key type as well.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(3)
        ret("jobcardimageno") = GetType(Integer)
        ret("jobcardno") = GetType(Nullable(Of Integer))
        ret("Jobcard") = GetType(Nullable(Of Integer))
        ret("docimgno") = GetType(Nullable(Of Integer))
        ret("Docimg") = GetType(Nullable(Of Integer))
        Return ret
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Assigns the backing fields directly, so no change is reported and no foreign row is checked;
    ''' keys missing from dict leave their fields untouched, and DBNull becomes Nothing, which for
    ''' the Integer key means 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' When sanitize is set, the dictionary is first passed through SanitizeDictionary with the
        ' field types from _Fields.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim obj As Object = Nothing
        If dict.TryGetValue("jobcardimageno", obj) Then
            If obj Is DBNull.Value Then
                _jobcardimageno = Nothing
            Else
                ' obj is converted implicitly to the field's type, so a value that cannot become
                ' an Integer throws here.
                _jobcardimageno = obj
            End If
        End If
        If dict.TryGetValue("jobcardno", obj) Then
            If obj Is DBNull.Value Then
                _jobcardno = Nothing
            Else
                _jobcardno = obj
            End If
        End If
        If dict.TryGetValue("docimgno", obj) Then
            If obj Is DBNull.Value Then
                _docimgno = Nothing
            Else
                _docimgno = obj
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the three stored columns are returned, not the loaded related objects, and a missing
    ''' key is written as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(3)
        ret("jobcardimageno") = _jobcardimageno
        ret("jobcardno") = _jobcardno
        ret("docimgno") = _docimgno
        Return ret
    End Function
    ''' <summary>
    ''' colidx gives the ordinal of each column in the reader; columns not in it leave their fields
    ''' as they are, so a partial select updates only the columns it returned.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("jobcardimageno", i) Then
            If reader.IsDBNull(i) Then
                _jobcardimageno = Nothing
            Else
                ' GetInt32 expects an integer column, and the reader throws on a column of another
                ' type.
                _jobcardimageno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("jobcardno", i) Then
            If reader.IsDBNull(i) Then
                _jobcardno = Nothing
            Else
                _jobcardno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("docimgno", i) Then
            If reader.IsDBNull(i) Then
                _docimgno = Nothing
            Else
                _docimgno = reader.GetInt32(i)
            End If
        End If
    End Sub
End Class
End Namespace
