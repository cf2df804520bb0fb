' Two row classes map database tables onto DDbase objects: one for serial rows that point at a job
' detail and a job card, and one for task types with a text description. Each property setter
' passes the value through PropertyModify, stores the result only when it differs and then calls
' PropertyHasChanged. Foreign numbers and their related objects are kept side by side. The number
' is what gets saved, while the object is loaded on demand through the _ddx context and dropped
' whenever the setter changes the number. The dictionary and data reader helpers fill the private
' fields directly, so they bypass the setters, change events and existence checks.
Imports melredor.DD.Jobcard_
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Jobcard_
''' <summary>
''' Row data for table [JOBCARD_SERIAL]
''' </summary>
<Serializable(), DataContract()> _
Public Class Jobcard_Serial
    Inherits DDbase

#Region " Constructors / Init"

#End Region

#Region " Properties "

    ''' <summary>
    ''' Forced Savable Field Override
    ''' </summary> 
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "JOBCARD_SERIAL"
        End Get
    End Property

    ''' <summary>
    ''' Forced Savable Field Override
    ''' </summary> 
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.jobserialno
        End Get
        Set(value As Object)
            ' CInt converts the boxed key, so any value convertible to Integer is accepted and
            ' anything else throws. Assignment goes through the jobserialno setter, so a differing
            ' key raises a change event.
            Me.jobserialno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Forced Savable Field Override
    ''' </summary> 
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "jobserialno"
        End Get
    End Property

    ''' <summary>
    ''' DOES NOT AUTOLOAD (Primary Key)
    ''' </summary> 
    Public ReadOnly Property jobserialno_NiceID() As String
        Get
            ' Unlike the foreign NiceID properties, this never returns Nothing: an unset key reads
            ' as "0".
            Return Me.jobserialno.ToString()
        End Get
    End Property
     
    ''' <summary>
    ''' [PrimaryKey] 
    ''' </summary>
    <DataMember()>
    Public Overridable Property jobserialno() As Integer
        Get
            Return Me._jobserialno
        End Get
        Set(value As Integer)
            Dim RaisePropertyChanged As Boolean = False
            ' The value returned by PropertyModify, not the caller's value, is what gets compared
            ' and stored.
            value = PropertyModify("jobserialno", value)
            If Me._jobserialno <> value Then RaisePropertyChanged = True

            If RaisePropertyChanged Then
                Me._jobserialno = value
                Me.PropertyHasChanged("jobserialno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' DOES NOT AUTOLOAD (Foreign Reference) 
    ''' </summary>
    <DataMember()>
    Public Overridable Property jobcardetailno() As System.Nullable(Of Integer)
        Get
            Return Me._jobcardetailno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' A zero is treated as no reference, so assigning 0 clears the link the same way as
            ' assigning Nothing.
            If value = 0 Then value = Nothing ' WORKSAROUND To VB.NET B0RK
            Dim RaisePropertyChanged As Boolean = False
            value = PropertyModify("jobcardetailno", value)
            ' Null-aware comparison: a number to Nothing counts as a change, but Nothing to
            ' Nothing does not. Numbers are compared with Equals, so 5 to 5 raises nothing.
            If value Is Nothing Then
                If Me._jobcardetailno IsNot Nothing Then RaisePropertyChanged = True
            ElseIf Not value.Equals(Me._jobcardetailno) Then
                RaisePropertyChanged = True
            End If

            If RaisePropertyChanged Then
                ' The existence check runs only when a context is attached, the new value is not
                ' Nothing, the context is not loading and __checkForeignExists is set. A missing
                ' row throws DatabaseNotFoundException before any field changes, so the old number
                ' and cached object stay intact.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Jobcard_.Jobdetails)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("JOBDETAILS #{0} Does Not Exist In Database [Jobcard_Serial]", value))
                End If
                ' Dropping the cached object makes the next access load the row for the new number
                ' instead of returning the one for the old number.
                Me._Jobcardetail = Nothing
                Me._jobcardetailno = value
                Me.PropertyHasChanged("jobcardetailno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache for the loaded job detail row; Nothing here means not loaded, not necessarily no
    ''' reference.
    ''' </summary>
    Private _Jobcardetail As melredor.Jobcard_.Jobdetails = Nothing
    ''' <summary>
    ''' Does Not Autoload (Foreign Reference)
    ''' </summary>
    <IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Jobcardetail() As melredor.Jobcard_.Jobdetails
        Get
            ' With no number there is nothing to load, so Nothing is returned without consulting
            ' __AutoLoad or the context.
            If Me._jobcardetailno Is Nothing Then Return Nothing
            If Me._Jobcardetail Is Nothing Then
                ' With __AutoLoad on, loading happens here, and if no context is attached the load
                ' exits quietly so the property returns Nothing. With it off, callers must call
                ' loadJobcardetail or setJobcardetail first or this throws.
                If __AutoLoad Then
                    loadJobcardetail()
                Else
                    Throw New Exception("Attempted to access Jobcardetail before calling loadJobcardetail [JOBDETAILS]")
                End If
            End If
            Return Me._Jobcardetail
        End Get
    End Property

    ''' <summary>
    ''' DOES NOT AUTOLOAD (Foreign Reference) 
    ''' </summary>
    Public ReadOnly Property jobcardetailno_NiceID() As String
        Get
            If Me.jobcardetailno Is Nothing Then Return Nothing
            Return Me.jobcardetailno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached; a row with a number but nothing cached returns
    ''' False.
    ''' </summary>
    Public Function isloadedJobcardetail() As Boolean
        If Me._Jobcardetail Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Clears only the cached object; jobcardetailno keeps its value, so a later load fetches the
    ''' same row again.
    ''' </summary>
    Public Sub unloadJobcardetail()
        Me._Jobcardetail = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fresh fetch even when an object is cached; cached makes the context use
    ''' LoadCached instead of Load.
    ''' </summary>
    Public Sub loadJobcardetail(Optional ByVal reload As Boolean = False, Optional ByVal [cached] As Boolean = False)
        ' Without a context, an autoload call becomes a silent no-op while an explicit call
        ' throws.
        If _ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadJobcardetail")
        End If
        If Me._jobcardetailno Is Nothing Then
            Me._Jobcardetail = Nothing
            Exit Sub
        End If

        ' Loads when nothing is cached, when reload is set, or when the cached object's key no
        ' longer matches the stored number. The last case covers _FromDictionary or _FromSQLReader
        ' changing the number without clearing the cache. Example: the cache holds detail 7 and
        ' the number is now 9, so row 9 is loaded.
        If Me._Jobcardetail Is Nothing OrElse reload OrElse (Me._Jobcardetail IsNot Nothing AndAlso (Me._Jobcardetail IsNot Nothing AndAlso CType(Me._Jobcardetail, Jobdetails).__primarykey <> Me._jobcardetailno)) Then
            If [cached] Then
                Me._Jobcardetail = _ddx.LoadCached(Of melredor.Jobcard_.Jobdetails)(Me._jobcardetailno)
            Else
                Me._Jobcardetail = _ddx.Load(Of melredor.Jobcard_.Jobdetails)(Me._jobcardetailno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the related object and its number together, without the PropertyModify call or
    ''' existence check used by the jobcardetailno setter.
    ''' </summary>
    Public Sub setJobcardetail(ByVal ob As melredor.Jobcard_.Jobdetails)
        Dim RaisePropertyChanged As Boolean = False
        If isloadedJobcardetail() Then
            If Me.Jobcardetail IsNot ob Then RaisePropertyChanged = True Else RaisePropertyChanged = False
        Else
            RaisePropertyChanged = True
        End If

        Me._Jobcardetail = ob
        ' Passing Nothing always raises the event, since either nothing was cached or the cached
        ' object differs from Nothing.
        If ob Is Nothing Then
            Me._jobcardetailno = Nothing
        Else
            ' For a non-null object the event depends only on whether the number changes. With 7
            ' stored, a different object whose key is 7 replaces the cache silently. An object
            ' with key 9 stores 9 and raises jobcardetailno.
            If ((Me._jobcardetailno IsNot Nothing) AndAlso (Me._jobcardetailno = ob.__primarykey)) Then
                'no changes
                RaisePropertyChanged = False
            Else
                ' Convert.ToInt32 turns the object's boxed key into the stored number.
                Me._jobcardetailno = Convert.ToInt32(ob.__primarykey)
                RaisePropertyChanged = True
            End If
        End If
        If RaisePropertyChanged Then Me.PropertyHasChanged("jobcardetailno")
    End Sub

    ''' <summary>
    ''' DOES NOT AUTOLOAD (Foreign Reference) 
    ''' </summary>
    <DataMember()>
    Public Overridable Property jobcardno() As System.Nullable(Of Integer)
        Get
            Return Me._jobcardno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' Same rules as jobcardetailno: 0 clears the link, and a new card number is checked
            ' against the JOBCARD table before it is stored.
            If value = 0 Then value = Nothing ' WORKSAROUND To VB.NET B0RK
            Dim RaisePropertyChanged As Boolean = False
            value = PropertyModify("jobcardno", value)
            If value Is Nothing Then
                If Me._jobcardno IsNot Nothing Then RaisePropertyChanged = True
            ElseIf Not value.Equals(Me._jobcardno) Then
                RaisePropertyChanged = True
            End If

            If RaisePropertyChanged Then
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Jobcard_.Jobcard)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Jobcard_Serial]", value))
                End If
                Me._Jobcard = Nothing
                Me._jobcardno = value
                Me.PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property

    Private _Jobcard As melredor.Jobcard_.Jobcard = Nothing
    ''' <summary>
    ''' Does Not Autoload (Foreign Reference)
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <IgnoreDataMember()>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Jobcard() As melredor.Jobcard_.Jobcard
        Get
            ' Same access rules as Jobcardetail: Nothing without a number, autoload when allowed,
            ' otherwise an exception until loadJobcard or setJobcard has run.
            If Me._jobcardno Is Nothing Then Return Nothing
            If Me._Jobcard Is Nothing Then
                If __AutoLoad Then
                    loadJobcard()
                Else
                    Throw New Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
                End If
            End If
            Return Me._Jobcard
        End Get
    End Property

    ''' <summary>
    ''' DOES NOT AUTOLOAD (Foreign Reference) 
    ''' </summary>
    Public ReadOnly Property jobcardno_NiceID() As String
        Get
            If Me.jobcardno Is Nothing Then Return Nothing
            Return Me.jobcardno.ToString()
        End Get
    End Property

    Public Function isloadedJobcard() As Boolean
        If Me._Jobcard Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadJobcard()
        Me._Jobcard = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors loadJobcardetail for the job card link, including the reload when the cached card's
    ''' key differs from jobcardno.
    ''' </summary>
    Public Sub loadJobcard(Optional ByVal reload As Boolean = False, Optional ByVal [cached] As Boolean = False)
        If _ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadJobcard")
        End If
        If Me._jobcardno Is Nothing Then
            Me._Jobcard = Nothing
            Exit Sub
        End If

        If Me._Jobcard Is Nothing OrElse reload OrElse (Me._Jobcard IsNot Nothing AndAlso (Me._Jobcard IsNot Nothing AndAlso CType(Me._Jobcard, Jobcard).__primarykey <> Me._jobcardno)) Then
            If [cached] Then
                Me._Jobcard = _ddx.LoadCached(Of melredor.Jobcard_.Jobcard)(Me._jobcardno)
            Else
                Me._Jobcard = _ddx.Load(Of melredor.Jobcard_.Jobcard)(Me._jobcardno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors setJobcardetail: jobcardno raises its event when the number changes or when Nothing
    ''' is passed.
    ''' </summary>
    Public Sub setJobcard(ByVal ob As melredor.Jobcard_.Jobcard)
        Dim RaisePropertyChanged As Boolean = False
        If isloadedJobcard() Then
            If Me.Jobcard IsNot ob Then RaisePropertyChanged = True Else RaisePropertyChanged = False
        Else
            RaisePropertyChanged = True
        End If

        Me._Jobcard = ob
        If ob Is Nothing Then
            Me._jobcardno = Nothing
        Else
            If ((Me._jobcardno IsNot Nothing) AndAlso (Me._jobcardno = ob.__primarykey)) Then
                'no changes
                RaisePropertyChanged = False
            Else
                Me._jobcardno = Convert.ToInt32(ob.__primarykey)
                RaisePropertyChanged = True
            End If
        End If
        If RaisePropertyChanged Then Me.PropertyHasChanged("jobcardno")
    End Sub

    ''' <summary>
    ''' LENGTH: 50
    ''' </summary>
    <DataMember()>
    Public Overridable Property serial() As String
        Get
            Return Me._serial
        End Get
        Set(value As String)
            Dim RaisePropertyChanged As Boolean = False
            ' Strings longer than 50 characters keep only their first 50, and the cut itself
            ' forces a change event even if the result equals the stored text. For example, a
            ' 60-character value keeps characters 1 to 50.
            If value IsNot Nothing AndAlso value.Length > 50 Then value = value.Substring(0, 50) : RaisePropertyChanged = True
            value = PropertyModify("serial", value)
            If value Is Nothing Then
                If Me._serial IsNot Nothing Then RaisePropertyChanged = True
            ElseIf Not value.Equals(Me._serial) Then
                RaisePropertyChanged = True
            End If

            If RaisePropertyChanged Then
                Me._serial = value
                Me.PropertyHasChanged("serial")
            End If
        End Set
    End Property
#End Region

#Region " Methods "

#Region " Serialization / ORM Helpers "

    ''' <summary>
    ''' Maps each accepted dictionary key to its expected type for SanitizeDictionary. Besides the
    ''' four column names, it also lists Jobcardetail and Jobcard.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(4)
        fields("jobserialno") = GetType(Integer)
        fields("jobcardetailno") = GetType(System.Nullable(Of Integer))
        fields("Jobcardetail") = GetType(System.Nullable(Of Integer))
        fields("jobcardno") = GetType(System.Nullable(Of Integer))
        fields("Jobcard") = GetType(System.Nullable(Of Integer))
        fields("serial") = GetType(String)
        Return fields
    End Function

    ''' <summary>
    ''' Cleans an incoming dictionary of invalid fields (for use by _FromDictionary only)
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' _Fields builds a new dictionary on every call.
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' The dictionary goes through _SanitizeDictionary only when sanitize is True; either way
        ' only the four column keys below are read.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim k As Object = Nothing

        ' A missing key leaves its field as it was, so a partial dictionary updates only the
        ' columns it contains. DBNull becomes Nothing, which for the Integer key means 0. Fields
        ' are written directly, with no truncation, PropertyModify, existence check or change
        ' event, and cached related objects are kept.
        If dict.TryGetValue("jobserialno", k) Then
            If k Is DBNull.Value Then
                _jobserialno = Nothing
            Else
                ' The boxed value is converted implicitly to Integer, so a value that cannot
                ' convert throws InvalidCastException.
                _jobserialno = k
            End If
        End If

        If dict.TryGetValue("jobcardetailno", k) Then
            If k Is DBNull.Value Then
                _jobcardetailno = Nothing
            Else
                _jobcardetailno = k
            End If
        End If

        If dict.TryGetValue("jobcardno", k) Then
            If k Is DBNull.Value Then
                _jobcardno = Nothing
            Else
                _jobcardno = k
            End If
        End If

        If dict.TryGetValue("serial", k) Then
            If k Is DBNull.Value Then
                _serial = Nothing
            Else
                _serial = k
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the four column fields only, without the related objects; an unset reference appears
    ''' as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)
        dict("jobserialno") = _jobserialno
        dict("jobcardetailno") = _jobcardetailno
        dict("jobcardno") = _jobcardno
        dict("serial") = _serial
        Return dict
    End Function


    ''' <summary>
    ''' colidx maps column names to reader ordinals. Only columns present in the result set are
    ''' read, and the others keep their current values.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim c As Integer = 0

        If colidx.TryGetValue("jobserialno", c) Then
            If reader.IsDBNull(c) Then
                _jobserialno = Nothing
            Else
                _jobserialno = reader.GetInt32(c)
            End If
        End If

        If colidx.TryGetValue("jobcardetailno", c) Then
            If reader.IsDBNull(c) Then
                _jobcardetailno = Nothing
            Else
                _jobcardetailno = reader.GetInt32(c)
            End If
        End If

        If colidx.TryGetValue("jobcardno", c) Then
            If reader.IsDBNull(c) Then
                _jobcardno = Nothing
            Else
                _jobcardno = reader.GetInt32(c)
            End If
        End If

        If colidx.TryGetValue("serial", c) Then
            If reader.IsDBNull(c) Then
                _serial = Nothing
            Else
                _serial = reader.GetString(c)
            End If
        End If

    End Sub

#End Region

#End Region

#Region " Private "
    Private _jobserialno As Integer

    ''' <summary>
    ''' Nothing means no job detail is linked; the setter turns 0 into Nothing.
    ''' </summary>
    Private _jobcardetailno As System.Nullable(Of Integer)

    Private _jobcardno As System.Nullable(Of Integer)

    ''' <summary>
    ''' Holds at most 50 characters when set through the serial property; the ORM helpers store
    ''' whatever they receive.
    ''' </summary>
    Private _serial As String

#End Region
End Class

''' <summary>
''' Row data for table [JOBCARD_TASK_TYPE]
''' </summary>
<Serializable(), DataContract()> _
Public Class Jobcard_Task_Type
    Inherits DDbase

#Region " Constructors / Init"

#End Region

#Region " Properties "

    ''' <summary>
    ''' Forced Savable Field Override
    ''' </summary> 
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "JOBCARD_TASK_TYPE"
        End Get
    End Property

    ''' <summary>
    ''' Forced Savable Field Override
    ''' </summary> 
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.jobcard_task_typeno
        End Get
        Set(value As Object)
            ' As in Jobcard_Serial, the boxed key goes through CInt and then through the
            ' jobcard_task_typeno setter.
            Me.jobcard_task_typeno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Forced Savable Field Override
    ''' </summary> 
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "jobcard_task_typeno"
        End Get
    End Property

    ''' <summary>
    ''' DOES NOT AUTOLOAD (Primary Key)
    ''' </summary> 
    Public ReadOnly Property jobcard_task_typeno_NiceID() As String
        Get
            Return Me.jobcard_task_typeno.ToString()
        End Get
    End Property
     
    ''' <summary>
    ''' [PrimaryKey] 
    ''' </summary>
    <DataMember()>
    Public Overridable Property jobcard_task_typeno() As Integer
        Get
            Return Me._jobcard_task_typeno
        End Get
        Set(value As Integer)
            Dim RaisePropertyChanged As Boolean = False
            value = PropertyModify("jobcard_task_typeno", value)
            ' A change event fires only when the key returned by PropertyModify differs from the
            ' stored one.
            If Me._jobcard_task_typeno <> value Then RaisePropertyChanged = True

            If RaisePropertyChanged Then
                Me._jobcard_task_typeno = value
                Me.PropertyHasChanged("jobcard_task_typeno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' LENGTH: 255
    ''' </summary>
    <DataMember()>
    Public Overridable Property description() As String
        Get
            Return Me._description
        End Get
        Set(value As String)
            Dim RaisePropertyChanged As Boolean = False
            ' Descriptions over 255 characters keep their first 255 and always raise the change
            ' event, the same way serial behaves.
            If value IsNot Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : RaisePropertyChanged = True
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If Me._description IsNot Nothing Then RaisePropertyChanged = True
            ElseIf Not value.Equals(Me._description) Then
                RaisePropertyChanged = True
            End If

            If RaisePropertyChanged Then
                Me._description = value
                Me.PropertyHasChanged("description")
            End If
        End Set
    End Property
#End Region

#Region " Methods "

#Region " Serialization / ORM Helpers "

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Only these two keys survive sanitizing for a task type.
        Dim fields As New Dictionary(Of String, Type)(2)
        fields("jobcard_task_typeno") = GetType(Integer)
        fields("description") = GetType(String)
        Return fields
    End Function

    ''' <summary>
    ''' Cleans an incoming dictionary of invalid fields (for use by _FromDictionary only)
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim k As Object = Nothing

        ' Direct field writes as in Jobcard_Serial: missing keys leave fields unchanged, and
        ' DBNull becomes 0 for the key or Nothing for description.
        If dict.TryGetValue("jobcard_task_typeno", k) Then
            If k Is DBNull.Value Then
                _jobcard_task_typeno = Nothing
            Else
                _jobcard_task_typeno = k
            End If
        End If

        If dict.TryGetValue("description", k) Then
            If k Is DBNull.Value Then
                _description = Nothing
            Else
                _description = k
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the two column values as stored, with Nothing rather than DBNull for an unset
    ''' description.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(2)
        dict("jobcard_task_typeno") = _jobcard_task_typeno
        dict("description") = _description
        Return dict
    End Function


    ''' <summary>
    ''' Reads only the columns listed in colidx; description comes from GetString, and the key from
    ''' GetInt32.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim c As Integer = 0

        If colidx.TryGetValue("jobcard_task_typeno", c) Then
            If reader.IsDBNull(c) Then
                _jobcard_task_typeno = Nothing
            Else
                _jobcard_task_typeno = reader.GetInt32(c)
            End If
        End If

        If colidx.TryGetValue("description", c) Then
            If reader.IsDBNull(c) Then
                _description = Nothing
            Else
                _description = reader.GetString(c)
            End If
        End If

    End Sub

#End Region

#End Region

#Region " Private "
    Private _jobcard_task_typeno As Integer

    ''' <summary>
    ''' Holds at most 255 characters when set through the description property.
    ''' </summary>
    Private _description As String

#End Region
End Class
End Namespace
