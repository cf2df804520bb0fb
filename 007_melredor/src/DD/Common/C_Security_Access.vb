' Maps one row of the C_SECURITY_ACCESS table to an object that holds a primary key, two nullable
' foreign keys (to a security object and a security group) and seven Boolean permission flags.
' Each public setter passes the incoming value through the base class's PropertyModify, does
' nothing when the value is unchanged, and reports a real change through PropertyHasChanged. Each
' foreign key is paired with a lazily filled object reference. Setting the key clears that object,
' the load method fills it from the MelreDorContext held in _ddx, and the set method writes the
' object and its key together. The conversion region writes the private fields directly from
' dictionaries and data readers, so those paths skip the setters' checks and change notifications.
Imports System.Runtime.Serialization
Imports melredor.ServiceModel
Imports d = melredor

Namespace DD.Common

''' <summary>
''' Marked both Serializable and DataContract, so only members tagged DataMember take part in
''' data-contract serialization. The object references, the table metadata and the NiceID strings
''' stay out of it.
''' </summary>
<Serializable()> <DataContract()> Public Class C_Security_Access
    Inherits DDbase


    #Region "Constructors"

    ''' <summary>
    ''' Leaves every field at its default: key 0, both foreign keys Nothing, all flags False and no
    ''' related objects cached.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

    ''' <summary>
    ''' Table name the base class works with for this entity. It is excluded from serialization
    ''' because it is fixed per type.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "C_SECURITY_ACCESS"
        End Get
    End Property

    ''' <summary>
    ''' Generic key accessor for base-class code. The setter goes through the secaccessno property
    ''' rather than the field, so PropertyModify and change notification still run. The Object value
    ''' is converted implicitly to Int32 on assignment.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Me.secaccessno
        End Get
        Set(value As Object)
            Me.secaccessno = value
        End Set
    End Property

    ''' <summary>
    ''' Column name that pairs with __primarykey. It must match the key used in _Fields,
    ''' _ToDictionary and the reader column map.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "secaccessno"
        End Get
    End Property

    #Region "NiceIDs"

    ''' <summary>
    ''' Plain string form of the key. The key is non-nullable, so an unsaved row gives "0" rather
    ''' than Nothing.
    ''' </summary>
    Public ReadOnly Property secaccessno_NiceID As String
        Get
            Return Me.secaccessno.ToString()
        End Get
    End Property

    #End Region

    #Region "Properties"


#Region "Property secaccessno (Int32)"


        ''' <summary>
        ''' Backing field for the primary key. The conversion methods write it directly, bypassing
        ''' the setter below.
        ''' </summary>
        Private _secaccessno As Int32

        <DataMember()>
        Public Overridable Property secaccessno As Int32
            Get
                Return _secaccessno
            End Get
            Set(value As Int32)
                Dim haschanged as boolean = false

                ' PropertyModify may replace the value. The change test uses its result, so a
                ' value rewritten back to the current one counts as no change.
                Value = PropertyModify("secaccessno", value)

                If Me._secaccessno <> Value Then haschanged = True


                ' The store and the notification happen only on a real change. Assigning 7 to a
                ' row whose key is already 7 raises nothing.
                If haschanged Then
                    Me._secaccessno = Value
                    PropertyHasChanged("secaccessno")
                End If
            End Set
        End Property
#End Region


#Region "Property secobno (Int32?)"


        ''' <summary>
        ''' Nothing means no security object is linked. A setter that receives 0 stores Nothing
        ''' instead of 0.
        ''' </summary>
        Private _secobno As Int32?

        <DataMember()>
        Public Overridable Property secobno As Int32?
            Get
                Return _secobno
            End Get
            Set(value As Int32?)
                ' Maps 0 to Nothing, so 0 is never stored as a link through this setter. A Nothing
                ' input makes the comparison yield Nothing, which If treats as false, so Nothing
                ' passes through unchanged.
                If value = 0 then value = Nothing
                Dim haschanged as boolean = false

                Value = PropertyModify("secobno", value)

                ' Nullable comparison is split in two. From Nothing to Nothing is no change.
                ' Setting 5 when the field holds Nothing or 4 is a change, because Equals is false
                ' in both cases.
                If value Is Nothing Then
                    If Me._secobno IsNot Nothing Then haschanged = True
                ElseIf Not value.Equals(Me._secobno) Then
                    haschanged = True
                End If


                If haschanged Then
                    ' The existence lookup runs only when a context is attached, the new key is
                    ' non-null, the context is not loading and __checkForeignExists is set. If the
                    ' lookup throws, it does so before any field changes, so the key and the
                    ' cached object keep their old values.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
                        If Not _ddx.Exists(Of d.Common.C_Security_Object)( value ) Then _
                            Throw New DatabaseNotFoundException(String.Format("C_SECURITY_OBJECT #{0} Does Not Exist In Database [C_Security_Access]", value))
                    End If

                    ' we are setting the foreign key, set the object to nothing
                    me._Secob = nothing

                    ' The cached object was cleared just above. The next Secob read therefore
                    ' loads the row for the new key rather than returning the old one.
                    Me._secobno = value
                    PropertyHasChanged("secobno")
                End If
            End Set
        End Property
#End Region


#Region "Object Property Secob (C_Security_Object)"

    ''' <summary>
    ''' Cache for the row named by _secobno. Nothing can mean either no link or not yet loaded, so
    ''' check _secobno to tell the two apart.
    ''' </summary>
    Private _Secob As d.Common.C_Security_Object = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Secob() As d.Common.C_Security_Object
        Get
            ' Tests the key before the cache. With no key this returns Nothing even if an object
            ' is still held, and it neither loads nor throws.
            If _secobno Is Nothing Then Return Nothing
            If _Secob Is Nothing Then
                ' With a key but no cached object, auto-load fills the cache on first read.
                ' Otherwise the caller must call loadSecob first, or the read throws.
                If __AutoLoad Then
                    loadSecob()
                Else
                    Throw New Exception("Attempted to access Secob before calling loadSecob [C_SECURITY_OBJECT]")
                End If
            End If
            Return _Secob
        End Get
    End Property

    ''' <summary>
    ''' Returns <see cref="secobno"/> as a string
    ''' </summary>
    Public ReadOnly Property secobno_NiceID() As String
        Get
            ' The double negative returns Nothing exactly when secobno is Nothing. For example, 12
            ' becomes "12".
            If Not secobno IsNot Nothing Then Return Nothing
            Return secobno.ToString()
        End Get
    End Property

    ''' <returns>
    ''' <b>True</b> if C_SECURITY_OBJECT is loaded in <see cref="Secob"/>, otherwise <b>False</b>
    ''' </returns>
    Public Function isloadedSecob() As Boolean
        ' Reports only whether the cache is filled. It does not check that the cached object's key
        ' still matches _secobno.
        If _Secob Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unloads C_Security_Object (<see cref="Secob"/>)
    ''' </summary>
    Public Sub unloadSecob()
        _Secob = Nothing
    End Sub

    ''' <summary>
    ''' Loads referenced C_Security_Object as property <see cref="Secob"/>
    ''' </summary>
    Public Sub loadSecob(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' With no context, auto-load mode returns quietly and leaves the cache empty. A Secob read
        ' in that state returns Nothing even when a key is set.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadSecob")
            End If
        End If

        ' A null key clears any cached object, so a stale reference cannot outlive an unlinked
        ' key.
        If (_secobno Is Nothing) Then
            _Secob = Nothing
            Exit Sub
        End If

        ' Fetches when nothing is cached, when reload is requested, or when the cached object's
        ' key differs from _secobno. For example, cached key 4 with _secobno 5 triggers a fetch of
        ' row 5.
        If _Secob Is Nothing OrElse _
            reload OrElse ( _
                _Secob IsNot Nothing AndAlso _
                _Secob.__primarykey <> _secobno) Then
            ' cached picks the context's LoadCached path instead of Load. Which of them reads the
            ' database is decided inside the context.
            If cached Then
                _Secob = ddx.LoadCached(Of d.Common.C_Security_Object)(_secobno)
            Else
                _Secob = ddx.Load(Of d.Common.C_Security_Object)(_secobno)
        End If
        End If
    End Sub

    ''' <summary>
    ''' Set the <see cref="Secob"/> object.<br/>
    ''' Must call <see cref="DDbase.save()"/> to persist it in database.
    ''' </summary>
    ''' <param name="ob"><see cref="d.Common.C_Security_Object"/> object to set Secob to</param>
    Public Sub setSecob(ByVal ob As d.Common.C_Security_Object)
        ' Unlike the secobno setter, this runs neither PropertyModify nor the existence check. An
        ' unsaved object can be linked here.
        Dim haschanged As Boolean = False
        ' An initial guess that the steps below mostly overwrite. It decides the outcome only when
        ' ob is Nothing: then a change is reported if anything was loaded other than Nothing, or
        ' if nothing was loaded at all.
        If Me.isloadedSecob() Then
            haschanged = Not (Me.Secob Is ob)
        Else
            haschanged = True
        End If

        ' The object is stored before the key comparison, so the cache holds ob even when no
        ' change is reported.
        Me._Secob = ob

        ' Clearing the link nulls the key as well, so the Secob getter returns Nothing afterwards.
        If ob Is Nothing Then
            Me._secobno = Nothing
        Else
            ' When ob is non-null, only the key comparison decides. If _secobno is 5 and ob's key
            ' is 5, no notification is sent. If _secobno is Nothing or 4, the key becomes 5 and a
            ' change is reported.
            If Not (Me._secobno Is Nothing) AndAlso Me._secobno = ob.__primarykey Then
                haschanged = False
            Else
                Me._secobno = Convert.ToInt32(ob.__primarykey)
                haschanged = True
            End If
        End If

        ' The notification uses the key's name, because the key field is what the row stores.
        If haschanged Then PropertyHasChanged("secobno")
    End Sub
#End Region


#Region "Property secgroupno (Int32?)"


        ''' <summary>
        ''' Nothing means no security group is linked. The setter treats 0 the same way as the
        ''' secobno setter does.
        ''' </summary>
        Private _secgroupno As Int32?

        <DataMember()>
        Public Overridable Property secgroupno As Int32?
            Get
                Return _secgroupno
            End Get
            Set(value As Int32?)
                ' Same 0-to-Nothing mapping as secobno. Assigning 0 to a row that already has no
                ' group raises no change.
                If value = 0 then value = Nothing
                Dim haschanged as boolean = false

                Value = PropertyModify("secgroupno", value)

                If value Is Nothing Then
                    If Me._secgroupno IsNot Nothing Then haschanged = True
                ElseIf Not value.Equals(Me._secgroupno) Then
                    haschanged = True
                End If


                If haschanged Then
                    ' The same guarded existence check as secobno, run against C_Security_Group
                    ' rows.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
                        If Not _ddx.Exists(Of d.Common.C_Security_Group)( value ) Then _
                            Throw New DatabaseNotFoundException(String.Format("C_SECURITY_GROUP #{0} Does Not Exist In Database [C_Security_Access]", value))
                    End If

                    ' we are setting the foreign key, set the object to nothing
                    me._Secgroup = nothing

                    ' The group cache was cleared just above, so the next Secgroup read reflects
                    ' the new key.
                    Me._secgroupno = value
                    PropertyHasChanged("secgroupno")
                End If
            End Set
        End Property
#End Region


#Region "Object Property Secgroup (C_Security_Group)"

    Private _Secgroup As d.Common.C_Security_Group = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Secgroup() As d.Common.C_Security_Group
        Get
            ' Returns Nothing for an unlinked group without loading. A linked but unloaded group
            ' needs __AutoLoad, or the read throws.
            If _secgroupno Is Nothing Then Return Nothing
            If _Secgroup Is Nothing Then
                If __AutoLoad Then
                    loadSecgroup()
                Else
                    Throw New Exception("Attempted to access Secgroup before calling loadSecgroup [C_SECURITY_GROUP]")
                End If
            End If
            Return _Secgroup
        End Get
    End Property

    ''' <summary>
    ''' Returns <see cref="secgroupno"/> as a string
    ''' </summary>
    Public ReadOnly Property secgroupno_NiceID() As String
        Get
            ' Returns Nothing when secgroupno is Nothing, otherwise its digits.
            If Not secgroupno IsNot Nothing Then Return Nothing
            Return secgroupno.ToString()
        End Get
    End Property

    ''' <returns>
    ''' <b>True</b> if C_SECURITY_GROUP is loaded in <see cref="Secgroup"/>, otherwise <b>False</b>
    ''' </returns>
    Public Function isloadedSecgroup() As Boolean
        ' A filled cache counts as loaded even if its key no longer matches _secgroupno.
        ' loadSecgroup handles that mismatch.
        If _Secgroup Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
        ''' Unloads C_Security_Group (<see cref="Secgroup"/>)
        ''' </summary>
        Public Sub unloadSecgroup()
            _Secgroup = Nothing
        End Sub

        ''' <summary>
        ''' Loads referenced C_Security_Group as property <see cref="Secgroup"/>
        ''' </summary>
        Public Sub loadSecgroup(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The no-context behaviour mirrors loadSecob: silent in auto-load mode, an exception
            ' otherwise.
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadSecgroup")
                End If
            End If

            If (_secgroupno Is Nothing) Then
                _Secgroup = Nothing
                Exit Sub
            End If

            ' A fetch happens for an empty cache, a forced reload, or a cached group whose key
            ' differs from _secgroupno.
            If _Secgroup Is Nothing OrElse _
                reload OrElse ( _
                _Secgroup IsNot Nothing AndAlso _
                _Secgroup.__primarykey <> _secgroupno) Then
                If cached Then
                    _Secgroup = ddx.LoadCached(Of d.Common.C_Security_Group)(_secgroupno)
                Else
                    _Secgroup = ddx.Load(Of d.Common.C_Security_Group)(_secgroupno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Set the <see cref="Secgroup"/> object.<br/>
        ''' Must call <see cref="DDbase.save()"/> to persist it in database.
        ''' </summary>
        ''' <param name="ob"><see cref="d.Common.C_Security_Group"/> object to set Secgroup to</param>
        Public Sub setSecgroup(ByVal ob As d.Common.C_Security_Group)
            ' Skips PropertyModify and the existence check, like setSecob.
            Dim haschanged As Boolean = False
            If Me.isloadedSecgroup() Then
                haschanged = Not (Me.Secgroup Is ob)
            Else
                haschanged = True
            End If

            ' The cache takes ob whether or not a change is reported.
            Me._Secgroup = ob

            If ob Is Nothing Then
                Me._secgroupno = Nothing
            Else
                ' With key 8 and a group whose key is 8, nothing is reported. With any other prior
                ' key, the key becomes that group's key and secgroupno is reported changed.
                If Not (Me._secgroupno Is Nothing) AndAlso Me._secgroupno = ob.__primarykey Then
                    haschanged = False
                Else
                    Me._secgroupno = Convert.ToInt32(ob.__primarykey)
                    haschanged = True
                End If
            End If

            If haschanged Then PropertyHasChanged("secgroupno")
        End Sub
#End Region


#Region "Property can_view (Boolean)"


        ''' <summary>
        ''' Non-nullable, so a database NULL in this column reads back as False.
        ''' </summary>
        Private _can_view As Boolean

        <DataMember()>
        Public Overridable Property can_view As Boolean
            Get
                Return _can_view
            End Get
            Set(value As Boolean)
                Dim haschanged as boolean = false

                ' Every flag setter follows the same pattern: PropertyModify first, then compare,
                ' store and notify only on a difference.
                Value = PropertyModify("can_view", value)

                ' Assigning False to a new object raises nothing, because the field already
                ' defaults to False.
                If Me._can_view <> Value Then haschanged = True


                If haschanged Then
                    Me._can_view = Value
                    PropertyHasChanged("can_view")
                End If
            End Set
        End Property
#End Region


#Region "Property can_create (Boolean)"


        Private _can_create As Boolean

        <DataMember()>
        Public Overridable Property can_create As Boolean
            Get
                Return _can_create
            End Get
            Set(value As Boolean)
                Dim haschanged as boolean = false

                Value = PropertyModify("can_create", value)

                If Me._can_create <> Value Then haschanged = True


                If haschanged Then
                    Me._can_create = Value
                    PropertyHasChanged("can_create")
                End If
            End Set
        End Property
#End Region


#Region "Property can_delete (Boolean)"


        Private _can_delete As Boolean

        <DataMember()>
        Public Overridable Property can_delete As Boolean
            Get
                Return _can_delete
            End Get
            Set(value As Boolean)
                Dim haschanged as boolean = false

                Value = PropertyModify("can_delete", value)

                If Me._can_delete <> Value Then haschanged = True


                If haschanged Then
                    Me._can_delete = Value
                    PropertyHasChanged("can_delete")
                End If
            End Set
        End Property
#End Region


#Region "Property can_edit (Boolean)"


        Private _can_edit As Boolean

        <DataMember()>
        Public Overridable Property can_edit As Boolean
            Get
                Return _can_edit
            End Get
            Set(value As Boolean)
                Dim haschanged as boolean = false

                Value = PropertyModify("can_edit", value)

                If Me._can_edit <> Value Then haschanged = True


                If haschanged Then
                    Me._can_edit = Value
                    PropertyHasChanged("can_edit")
                End If
            End Set
        End Property
#End Region


#Region "Property can_view_own (Boolean)"


        Private _can_view_own As Boolean

        <DataMember()>
        Public Overridable Property can_view_own As Boolean
            Get
                Return _can_view_own
            End Get
            Set(value As Boolean)
                Dim haschanged as boolean = false

                Value = PropertyModify("can_view_own", value)

                If Me._can_view_own <> Value Then haschanged = True


                If haschanged Then
                    Me._can_view_own = Value
                    PropertyHasChanged("can_view_own")
                End If
            End Set
        End Property
#End Region


#Region "Property edit_restricted (Boolean)"


        Private _edit_restricted As Boolean

        <DataMember()>
        Public Overridable Property edit_restricted As Boolean
            Get
                Return _edit_restricted
            End Get
            Set(value As Boolean)
                Dim haschanged as boolean = false

                Value = PropertyModify("edit_restricted", value)

                If Me._edit_restricted <> Value Then haschanged = True


                If haschanged Then
                    Me._edit_restricted = Value
                    PropertyHasChanged("edit_restricted")
                End If
            End Set
        End Property
#End Region


#Region "Property can_view_restricted (Boolean)"


        Private _can_view_restricted As Boolean

        <DataMember()>
        Public Overridable Property can_view_restricted As Boolean
            Get
                Return _can_view_restricted
            End Get
            Set(value As Boolean)
                Dim haschanged as boolean = false

                Value = PropertyModify("can_view_restricted", value)

                If Me._can_view_restricted <> Value Then haschanged = True


                If haschanged Then
                    Me._can_view_restricted = Value
                    PropertyHasChanged("can_view_restricted")
                End If
            End Set
        End Property
#End Region



#End Region

    #Region "Conversion Functions"

    ''' <summary>
    ''' Name-to-type map handed to DDbase.SanitizeDictionary. The object property names Secob and
    ''' Secgroup are listed with their key type, Int32?, next to the scalar columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim result As New Dictionary(Of String, Type)(10)
        result("secaccessno") = GetType(Int32)
        result("secobno") = GetType(Int32?)
        result("Secob") = GetType(Int32?)
        result("secgroupno") = GetType(Int32?)
        result("Secgroup") = GetType(Int32?)
        result("can_view") = GetType(Boolean)
        result("can_create") = GetType(Boolean)
        result("can_delete") = GetType(Boolean)
        result("can_edit") = GetType(Boolean)
        result("can_view_own") = GetType(Boolean)
        result("edit_restricted") = GetType(Boolean)
        result("can_view_restricted") = GetType(Boolean)

        Return result
    End Function

    ''' <summary>
    ''' Shadows rather than overrides, so callers reach this version only through the
    ''' C_Security_Access type itself.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes fields directly, without setters, so there is no PropertyModify, no notification, no
    ''' foreign-key check and no clearing of the Secob or Secgroup caches. Keys missing from dict
    ''' leave their fields as they were.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            ' Sanitizing is optional. Without it, each value is converted on assignment, and a
            ' value of the wrong kind fails there.
            dict = _SanitizeDictionary(dict)
        End If

        Dim o As Object = Nothing

        ' DBNull becomes Nothing. Assigned to this non-nullable field, that gives 0.
        If dict.TryGetValue("secaccessno", o) Then
            If o Is DBNull.Value Then
                Me._secaccessno = Nothing
            Else
                Me._secaccessno = o
            End If
        End If

        If dict.TryGetValue("secobno", o) Then
            If o Is DBNull.Value Then
                Me._secobno = Nothing
            Else
                Me._secobno = o
            End If
        End If

        If dict.TryGetValue("secgroupno", o) Then
            If o Is DBNull.Value Then
                Me._secgroupno = Nothing
            Else
                Me._secgroupno = o
            End If
        End If

        ' For the flags, DBNull maps to False, the same default as a fresh object.
        If dict.TryGetValue("can_view", o) Then
            If o Is DBNull.Value Then
                Me._can_view = False
            Else
                Me._can_view = o
            End If
        End If

        If dict.TryGetValue("can_create", o) Then
            If o Is DBNull.Value Then
                Me._can_create = False
            Else
                Me._can_create = o
            End If
        End If

        If dict.TryGetValue("can_delete", o) Then
            If o Is DBNull.Value Then
                Me._can_delete = False
            Else
                Me._can_delete = o
            End If
        End If

        If dict.TryGetValue("can_edit", o) Then
            If o Is DBNull.Value Then
                Me._can_edit = False
            Else
                Me._can_edit = o
            End If
        End If

        If dict.TryGetValue("can_view_own", o) Then
            If o Is DBNull.Value Then
                Me._can_view_own = False
            Else
                Me._can_view_own = o
            End If
        End If

        If dict.TryGetValue("edit_restricted", o) Then
            If o Is DBNull.Value Then
                Me._edit_restricted = False
            Else
                Me._edit_restricted = o
            End If
        End If

        If dict.TryGetValue("can_view_restricted", o) Then
            If o Is DBNull.Value Then
                Me._can_view_restricted = False
            Else
                Me._can_view_restricted = o
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits only the ten stored columns, not the object properties. A null foreign key is written
    ''' as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)(10)
        result("secaccessno") = Me._secaccessno
        result("secobno") = Me._secobno
        result("secgroupno") = Me._secgroupno
        result("can_view") = Me._can_view
        result("can_create") = Me._can_create
        result("can_delete") = Me._can_delete
        result("can_edit") = Me._can_edit
        result("can_view_own") = Me._can_view_own
        result("edit_restricted") = Me._edit_restricted
        result("can_view_restricted") = Me._can_view_restricted

        Return result
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column absent from the map leaves its field
    ''' untouched, so a partial select updates only the columns it names.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' Starts at 0 and is reassigned by each successful TryGetValue before use.
        Dim i As Integer = Nothing

        ' A NULL key column reads as 0. GetInt32 expects the column to come back as a 32-bit
        ' integer.
        If colidx.TryGetValue("secaccessno", i) Then
            If reader.IsDBNull(i) Then
                Me._secaccessno = Nothing
            Else
                Me._secaccessno = reader.GetInt32(i)
            End If
        End If

        ' NULL becomes Nothing here, but a stored 0 stays 0, because the setter's 0-to-Nothing
        ' mapping is not applied on this path.
        If colidx.TryGetValue("secobno", i) Then
            If reader.IsDBNull(i) Then
                Me._secobno = Nothing
            Else
                Me._secobno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("secgroupno", i) Then
            If reader.IsDBNull(i) Then
                Me._secgroupno = Nothing
            Else
                Me._secgroupno = reader.GetInt32(i)
            End If
        End If

        ' NULL reads as False. GetBoolean expects a Boolean column from the reader.
        If colidx.TryGetValue("can_view", i) Then
            If reader.IsDBNull(i) Then
                Me._can_view = False
            Else
                Me._can_view = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("can_create", i) Then
            If reader.IsDBNull(i) Then
                Me._can_create = False
            Else
                Me._can_create = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("can_delete", i) Then
            If reader.IsDBNull(i) Then
                Me._can_delete = False
            Else
                Me._can_delete = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("can_edit", i) Then
            If reader.IsDBNull(i) Then
                Me._can_edit = False
            Else
                Me._can_edit = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("can_view_own", i) Then
            If reader.IsDBNull(i) Then
                Me._can_view_own = False
            Else
                Me._can_view_own = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("edit_restricted", i) Then
            If reader.IsDBNull(i) Then
                Me._edit_restricted = False
            Else
                Me._edit_restricted = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("can_view_restricted", i) Then
            If reader.IsDBNull(i) Then
                Me._can_view_restricted = False
            Else
                Me._can_view_restricted = reader.GetBoolean(i)
            End If
        End If
    End Sub

    #End Region

End Class

End Namespace
