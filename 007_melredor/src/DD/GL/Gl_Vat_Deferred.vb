' Maps one row of the GL_VAT_DEFERRED table to an entity built on DDbase, with an integer key, an
' optional link to a C_Audit_Trail record and a note of at most 255 characters. Each setter passes
' the new value through PropertyModify, compares the result with the stored field, and calls
' PropertyHasChanged only when the value really differs. The audit link is held twice: auditno
' stores the key and _Audit caches the loaded object. Changing the key clears the cache, and Audit
' reloads it on demand through the context when __AutoLoad is on. The dictionary and data-reader
' loaders write the backing fields directly, skipping the setters and their checks.
Imports melredor.DD.Common
Imports System.Runtime.Serialization
Imports Newtonsoft.Json


Namespace DD.GL

    <Serializable(), DataContract()> _
    Public Class Gl_Vat_Deferred
        Inherits DDbase


        Private _vatdeferno As Integer
        ''' <summary>
        ''' Key of the linked audit record; Nothing means no link, and the setter never stores 0.
        ''' </summary>
        Private _auditno As Nullable(Of Int32)
        ''' <summary>
        ''' Cached audit object for _auditno; cleared whenever the key changes, so it cannot point
        ''' at a record other than the current key.
        ''' </summary>
        Private _Audit As melredor.Common.C_Audit_Trail = Nothing
        Private _note As String


        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "GL_VAT_DEFERRED"
            End Get
        End Property
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Set(value As Object)
                ' Goes through the vatdeferno setter, so primary-key writes get the same
                ' PropertyModify call and change tracking.
                vatdeferno = value
            End Set
            Get
                Return vatdeferno
            End Get
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "vatdeferno"
            End Get
        End Property
        Public ReadOnly Property vatdeferno_NiceID As String
            Get
                Return vatdeferno.ToString
            End Get
        End Property
        <DataMember()> _
        Public Overridable Property vatdeferno As Integer
            Get
                Return _vatdeferno
            End Get
            Set(value As Integer)
                Dim newval As Integer = value
                ' The comparison below uses the value after PropertyModify, not the raw value
                ' passed in.
                newval = PropertyModify("vatdeferno", newval)
                Dim propChanged As Boolean = False
                If _vatdeferno <> newval Then propChanged = True
                If propChanged Then
                    _vatdeferno = newval
                    PropertyHasChanged("vatdeferno")
                End If
            End Set
        End Property
        <DataMember()> _
        Public Overridable Property auditno As Nullable(Of Int32)
            Get
                Return _auditno
            End Get
            Set(value As Nullable(Of Int32))
                ' Zero counts as no link: setting 0 stores Nothing and raises a change only if a
                ' key was stored before.
                If value = 0 Then value = Nothing
                Dim newval As Nullable(Of Int32) = value
                newval = PropertyModify("auditno", newval)
                Dim propChanged As Boolean = False
                If Not newval.HasValue Then
                    If _auditno.HasValue Then propChanged = True
                Else
                    If Not newval.Equals(_auditno) Then propChanged = True
                End If
                If propChanged Then
                    ' The existence check runs only when a context is attached, the new key has a
                    ' value, the context is not loading and __checkForeignExists is set; on
                    ' failure it throws before any field changes.
                    If Not _ddx Is Nothing AndAlso newval.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(newval) Then
                        Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Gl_Vat_Deferred]", newval))
                    End If
                    _Audit = Nothing
                    _auditno = newval
                    PropertyHasChanged("auditno")
                End If
            End Set
        End Property
        <System.ComponentModel.Browsable(True), IgnoreDataMember(), JsonIgnore()> _
        Public Overridable ReadOnly Property Audit As melredor.Common.C_Audit_Trail
            Get
                ' With no key there is nothing to load, so the cache is ignored and Nothing is
                ' returned.
                If Not _auditno.HasValue Then Return Nothing
                If _Audit Is Nothing Then
                    ' With __AutoLoad the first access loads the record; without it, callers must
                    ' call loadAudit first.
                    If __AutoLoad Then
                        loadAudit(False)
                    Else
                        Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                    End If
                End If
                Return _Audit
            End Get
        End Property
        Public ReadOnly Property auditno_NiceID As String
            Get
                If Not auditno.HasValue Then Return Nothing
                Return auditno.ToString
            End Get
        End Property
        Public Function isloadedAudit() As Boolean
            If Me._Audit Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadAudit()
            Me._Audit = Nothing
        End Sub
        Public Sub loadAudit(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                ' Under __AutoLoad a missing context returns quietly, leaving _Audit unset, so the
                ' Audit getter then returns Nothing.
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadAudit")
            End If

            If Not Me._auditno.HasValue Then
                _Audit = Nothing
                Exit Sub
            End If

            ' A cached object is reused only if its key matches auditno; for example, a cached
            ' record 5 with auditno 7 forces a reload.
            If _Audit IsNot Nothing AndAlso Not reload Then
                If _Audit.__primarykey <> auditno Then
                    reload = True
                End If
            Else
                reload = True
            End If

            If reload Then
                ' The cached flag picks LoadCached over Load.
                If cached Then
                    _Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(auditno)
                Else
                    _Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(auditno)
                End If

            End If

        End Sub
        ''' <summary>
        ''' Sets the object and the key together, with no PropertyModify call and no existence
        ''' check.
        ''' </summary>
        Public Sub setAudit(ob As melredor.Common.C_Audit_Trail)
            Dim propChanged As Boolean
            If isloadedAudit() Then
                If (Not Me.Audit Is ob) Then
                    propChanged = True
                Else
                    propChanged = False
                End If
            Else
                propChanged = True
            End If

            ' The object is stored before the key checks, so passing Nothing also clears the key.
            Me._Audit = ob
            If ob Is Nothing Then
                _auditno = Nothing
            ElseIf _auditno.HasValue AndAlso _auditno = ob.__primarykey Then
                propChanged = False
            Else
                _auditno = Convert.ToInt32(ob.__primarykey)
                propChanged = True
            End If

            If propChanged Then
                PropertyHasChanged("auditno")
            End If
        End Sub
        <DataMember()> _
        Public Overridable Property note As String
            Get
                Return _note
            End Get
            Set(value As String)
                Dim propChanged As Boolean = False
                ' Text longer than 255 characters is cut to 255 and always counts as a change,
                ' even if the cut text equals the stored note.
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    propChanged = True
                End If
                Dim newval As String = value
                newval = PropertyModify("note", newval)

                If newval Is Nothing Then
                    If _note IsNot Nothing Then propChanged = True
                ElseIf Not newval.Equals(_note) Then
                    propChanged = True
                End If

                If propChanged Then
                    _note = newval
                    PropertyHasChanged("note")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Lists each field name with its .NET type; the list is passed to SanitizeDictionary along
        ''' with the incoming values.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(3)

            dict.Add("vatdeferno", GetType(Int32))
            dict.Add("auditno", GetType(Nullable(Of Int32)))
            dict.Add("Audit", GetType(Nullable(Of Int32)))
            dict.Add("note", GetType(String))

            Return dict
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Writes fields straight from the dictionary with no change events or foreign-key checks;
        ''' keys that are missing leave their fields unchanged.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim oval As Object = Nothing

            If dict.TryGetValue("vatdeferno", oval) Then
                If oval Is DBNull.Value Then
                    ' Assigning Nothing to an Integer stores 0.
                    _vatdeferno = Nothing
                Else
                    _vatdeferno = oval
                End If
            End If

            If dict.TryGetValue("auditno", oval) Then
                If oval Is DBNull.Value Then
                    _auditno = Nothing
                Else
                    _auditno = oval
                End If
            End If


            If dict.TryGetValue("note", oval) Then
                If oval Is DBNull.Value Then
                    _note = Nothing
                Else
                    _note = oval
                End If
            End If

        End Sub
        ''' <summary>
        ''' Exports only the three stored columns; the cached Audit object is not included.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(3)

            dict.Add("vatdeferno", _vatdeferno)

            dict.Add("auditno", _auditno)
            dict.Add("note", _note)

            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals; a column that has no entry leaves its field
        ''' as it was, and DB nulls clear the field.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0

            If colidx.TryGetValue("vatdeferno", idx) Then
                If reader.IsDBNull(idx) Then _vatdeferno = Nothing Else _vatdeferno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("auditno", idx) Then
                If reader.IsDBNull(idx) Then _auditno = Nothing Else _auditno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("note", idx) Then
                If reader.IsDBNull(idx) Then _note = Nothing Else _note = reader.GetString(idx)
            End If

        End Sub


    End Class
End Namespace
