' Holds one C_FORMTABLE_USER row, keyed by form_user_no, with two nullable foreign keys: formno
' points at a C_Formtable row and userno at an Employees row. Each key setter turns 0 into Nothing
' and passes the value through PropertyModify. When a data context is attached, it checks that the
' parent row exists. It then drops the cached parent object and reports the change. The parent
' objects come either lazily through the Form and User getters or loadForm/loadUser, or are
' attached with setForm/setUser, which also keep the key in step. Loading from a dictionary or
' data reader writes the backing fields directly and skips all setter logic.
Imports System.Runtime.Serialization
Imports melredor.Common
Imports melredor.Employee

Namespace DD.Common

''' <summary>
''' C_Formtable_User
''' </summary>
<Serializable, DataContract()> _
Public Class C_Formtable_User
    Inherits DDbase

#Region " Properties "

    ''' <summary>Underlying meta data for C_Formtable_User</summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            ' Fixed table name for this entity; __pkcolname names its key column and __primarykey
            ' reads and writes that column's value.
            Return "C_FORMTABLE_USER"
        End Get
    End Property

    ''' <summary>Underlying meta data for C_Formtable_User</summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            Return Me.form_user_no
        End Get
        Set(ByVal value As Object)
            ' Goes through the form_user_no setter, so the Object value is converted to Int32 and
            ' PropertyModify and change reporting still run.
            Me.form_user_no = value
        End Set
    End Property

    ''' <summary>Underlying meta data for C_Formtable_User</summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "form_user_no"
        End Get
    End Property


    ''' <summary>Get the NiceID for the table (form_user_no) </summary>
    Public ReadOnly Property form_user_no_NiceID() As String
        Get
            ' Integer key as decimal text; a row whose key was never set gives "0", the Int32
            ' default.
            Return form_user_no.ToString
        End Get
    End Property

    ''' <summary>Field (form_user_no) - Primary Key</summary> 
    <DataMember()>
    Public Overridable Property form_user_no() As System.Int32
        Get
            Return Me._form_user_no
        End Get
        Set(ByVal value As System.Int32)
            Dim Modified As Boolean = False
            ' PropertyModify has the last word on the value, and the comparison below uses what it
            ' returns, so a returned value equal to the current one leaves the field and change
            ' state untouched.
            value = PropertyModify("form_user_no", value)
            If Me._form_user_no <> value Then Modified = True
            If Modified Then
                Me._form_user_no = value
                PropertyHasChanged("form_user_no")
            End If
        End Set
    End Property
    Private _form_user_no As System.Int32

    ''' <summary>Field (formno) - FK to C_Formtable</summary> 
    <DataMember()>
    Public Overridable Property formno() As System.Nullable(Of Int32)
        Get
            Return Me._formno
        End Get
        Set(ByVal value As System.Nullable(Of Int32))
            Dim Modified As Boolean = False

            ' Zero means no parent: assigning 0 while _formno is 5 stores Nothing and reports a
            ' change, while assigning 0 to an already empty key changes nothing.
            If Not value Is Nothing AndAlso value = 0 Then value = Nothing

            value = PropertyModify("formno", value)
            If value Is Nothing Then
                If Me._formno IsNot Nothing Then Modified = True
            ElseIf Not value.Equals(Me._formno) Then
                Modified = True
            End If
            If Modified Then
                'Check that Foreign Key Exists
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso _ddx._loading = False Then
                    If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Formtable)(value) Then Throw New DatabaseNotFoundException(String.Format("C_FORMTABLE #{0} Does Not Exist In Database [C_Formtable_User]", value))
                End If
                ' Dropping the cached parent makes the next Form access load the row for the new
                ' key instead of returning the old parent.
                _Form = Nothing
                Me._formno = value
                PropertyHasChanged("formno")
            End If
        End Set
    End Property
    Private _formno As System.Nullable(Of Int32)

    ''' <summary>Object (Form) - Link to Parent C_Formtable </summary>
    <IgnoreDataMember(), System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Form() As melredor.Common.C_Formtable
        Get
            ' An empty key means there is no parent, and no load is attempted.
            If Me._formno Is Nothing Then Return Nothing
            If Me._Form Is Nothing Then
                ' Loads lazily on first access. With __AutoLoad off, callers must call loadForm or
                ' setForm first, or this throws. With __AutoLoad on but no data context, loadForm
                ' returns quietly and this still returns Nothing.
                If __AutoLoad Then
                    Me.loadForm()
                Else
                    Throw New Exception("Attempted to access Form before calling loadForm [C_FORMTABLE]")
                End If
            End If
            Return Me._Form
        End Get
    End Property
    Private _Form As melredor.Common.C_Formtable = Nothing


    ''' <summary>Get the NiceID for the table (formno) </summary>
    Public ReadOnly Property formno_NiceID() As String
        Get
            If Me.formno Is Nothing Then Return Nothing
            Return Me.formno.ToString
        End Get
    End Property

    ''' <summary>Is C_Formtable loaded</summary>
    Public Function isloadedForm() As Boolean
        ' Looks only at the cached object, so it stays False for a set key whose parent was never
        ' loaded, and it never triggers a load.
        If Me._Form Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>Unload C_Formtable from memory, this ensures that any changes you have made are lost</summary>
    Public Sub unloadForm()
        ' Only the cached object is cleared; formno keeps its value, so the next Form access loads
        ' a fresh copy from the context.
        Me._Form = Nothing
    End Sub

    ''' <summary>Load C_Formtable from Database</summary>
    ''' <param name="reload">Force reload of C_Formtable even if already loaded</param>
    ''' <param name="cached">Allow use of cached copy of C_Formtable</param>
    Public Sub loadForm(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim db As MelreDorContext = Me._ddx
        ' Without a data context, auto-load mode gives up silently, while an explicit call throws.
        If db Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadForm")
        End If
        If Me._formno Is Nothing Then
            Me._Form = Nothing
        Else
            ' An already loaded parent is kept unless reload is True or its own key no longer
            ' matches formno. For example, a loaded parent with key 3 while formno is 4 jumps to
            ' load_form.
            If Not Me._Form Is Nothing Then
                If reload = False Then
                    If Not Me._Form Is Nothing Then
                        If Me._Form.__primarykey <> Me._formno Then GoTo load_form
                    End If
                    Exit Sub
                End If
            End If
load_form:
            ' The cached flag picks LoadCached over Load; either way the result, including any
            ' Nothing the context returns, replaces _Form.
            If cached = True Then
                Me._Form = db.LoadCached(Of melredor.Common.C_Formtable)(Me._formno)
            Else
                Me._Form = db.Load(Of melredor.Common.C_Formtable)(Me._formno)
            End If
        End If
    End Sub

    ''' <summary>Set C_Formtable Class. Ties Formno to the Primary Key of C_Formtable</summary>
    Public Sub setForm(ob As melredor.Common.C_Formtable)
        ' isloadedForm is tested first so AndAlso skips the Form getter, which could load or
        ' throw. The flag starts True unless this exact object is already attached.
        Dim modified As Boolean = Not (Me.isloadedForm AndAlso Me.Form Is ob)
        Me._Form = ob
        If ob Is Nothing Then
            Me._formno = Nothing
        Else
            ' Matching keys count as no change even for a different instance: with formno 7 and an
            ' object whose key is 7, no PropertyHasChanged is raised.
            If Not Me._formno Is Nothing AndAlso Me._formno = ob.__primarykey Then
                modified = False
            Else
                ' The key is written to the backing field, bypassing PropertyModify and the
                ' existence check in the formno setter.
                Me._formno = CType(ob.__primarykey, Int32)
                modified = True
            End If
        End If
        ' Passing Nothing always reports a change, because the initial test is only False when a
        ' non-null parent is loaded and is the same object.
        If modified Then PropertyHasChanged("formno")
    End Sub

    ''' <summary>Field (userno) - FK to EMPLOYEES</summary> 
    <DataMember()>
    Public Overridable Property userno() As System.Nullable(Of Int32)
        Get
            Return Me._userno
        End Get
        Set(ByVal value As System.Nullable(Of Int32))
            Dim Modified As Boolean = False

            ' Same zero-to-Nothing rule as formno: assigning 0 clears the employee link.
            If Not value Is Nothing AndAlso value = 0 Then value = Nothing

            value = PropertyModify("userno", value)
            If value Is Nothing Then
                If Me._userno IsNot Nothing Then Modified = True
            ElseIf Not value.Equals(Me._userno) Then
                Modified = True
            End If
            If Modified Then
                'Check that Foreign Key Exists
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso _ddx._loading = False Then
                    If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [C_Formtable_User]", value))
                End If
                ' Clears the cached employee so User reloads for the new key.
                _User = Nothing
                Me._userno = value
                PropertyHasChanged("userno")
            End If
        End Set
    End Property
    Private _userno As System.Nullable(Of Int32)

    ''' <summary>Object (User) - Link to Parent EMPLOYEES </summary>
    <System.ComponentModel.Browsable(True), IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property User() As melredor.Employee.Employees
        Get
            If Me._userno Is Nothing Then Return Nothing
            If Me._User Is Nothing Then
                ' Same contract as Form: with __AutoLoad off, loadUser or setUser must come first
                ' or this throws.
                If __AutoLoad Then
                    Me.loadUser()
                Else
                    Throw New Exception("Attempted to access User before calling loadUser [EMPLOYEES]")
                End If
            End If
            Return Me._User
        End Get
    End Property
    Private _User As melredor.Employee.Employees = Nothing


    ''' <summary>Get the NiceID for the table (userno) </summary>
    Public ReadOnly Property userno_NiceID() As String
        Get
            If Me.userno Is Nothing Then Return Nothing
            Return Me.userno.ToString
        End Get
    End Property

    ''' <summary>Is EMPLOYEES loaded</summary>
    Public Function isloadedUser() As Boolean
        If Me._User Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>Unload EMPLOYEES from memory, this ensures that any changes you have made are lost</summary>
    Public Sub unloadUser()
        Me._User = Nothing
    End Sub

    ''' <summary>Load EMPLOYEES from Database</summary>
    ''' <param name="reload">Force reload of EMPLOYEES even if already loaded</param>
    ''' <param name="cached">Allow use of cached copy of EMPLOYEES</param>
    Public Sub loadUser(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim db As MelreDorContext = Me._ddx
        If db Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadUser")
        End If
        If Me._userno Is Nothing Then
            Me._User = Nothing
        Else
            If Not Me._User Is Nothing Then
                If reload = False Then
                    If Not Me._User Is Nothing Then
                        ' A loaded employee whose key differs from userno is reloaded even when
                        ' reload is False.
                        If Me._User.__primarykey <> Me._userno Then GoTo load_user
                    End If
                    Exit Sub
                End If
            End If
load_user:
            If cached = True Then
                Me._User = db.LoadCached(Of melredor.Employee.Employees)(Me._userno)
            Else
                Me._User = db.Load(Of melredor.Employee.Employees)(Me._userno)
            End If
        End If
    End Sub

    ''' <summary>Set EMPLOYEES Class. Ties Userno to the Primary Key of EMPLOYEES</summary>
    Public Sub setUser(ob As melredor.Employee.Employees)
        ' isloadedUser guards the User getter so building this flag never loads or throws.
        Dim modified As Boolean = Not (Me.isloadedUser AndAlso Me.User Is ob)
        Me._User = ob
        If ob Is Nothing Then
            Me._userno = Nothing
        Else
            If Not Me._userno Is Nothing AndAlso Me._userno = ob.__primarykey Then
                modified = False
            Else
                ' Written to the backing field, so PropertyModify and the Employees existence
                ' check are bypassed.
                Me._userno = CType(ob.__primarykey, Int32)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("userno")
    End Sub

#End Region

#Region " Overrides "

    ''' <summary>Returns Dictionary Array of Fields</summary>
    ''' <remarks>Allows For Easy Check For Fieldname Existence</remarks>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Maps field names to types for SanitizeDictionary. Besides the three stored columns, it
        ' lists Form and User, typed as the nullable keys.
        Dim dict As New Dictionary(Of String, Type)(3)
        dict.Add("form_user_no", GetType(Int32))
        dict.Add("formno", GetType(System.Nullable(Of Int32)))
        dict.Add("Form", GetType(System.Nullable(Of Int32)))
        dict.Add("userno", GetType(System.Nullable(Of Int32)))
        dict.Add("User", GetType(System.Nullable(Of Int32)))
        Return dict
    End Function

    ''' <summary>Sanitize Dictionary Against Fields</summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Shared Shadows hides the base member of the same name, so a call made through a DDbase
        ' reference does not reach this version.
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>Fill Object From Dictionary</summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Backing fields are written directly, so no zero-to-Nothing, foreign key check,
        ' PropertyModify or change reporting happens. Keys absent from dict leave their fields as
        ' they were.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim ovalue = Nothing
        If dict.TryGetValue("form_user_no", ovalue) Then
            ' DBNull on the non-nullable key stores Nothing, which VB turns into 0.
            If ovalue Is DBNull.Value Then Me._form_user_no = Nothing Else Me._form_user_no = ovalue
        End If
        If dict.TryGetValue("formno", ovalue) Then
            If ovalue Is DBNull.Value Then Me._formno = Nothing Else Me._formno = ovalue
        End If
        If dict.TryGetValue("userno", ovalue) Then
            If ovalue Is DBNull.Value Then Me._userno = Nothing Else Me._userno = ovalue
        End If
    End Sub

    ''' <summary>Return Fields and Values in Dictionary Format</summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Holds only the three stored keys, not the loaded Form or User objects; an empty nullable
        ' key is added as Nothing.
        Dim dict As New Dictionary(Of String, Object)(3)
        dict.Add("form_user_no", Me._form_user_no)
        dict.Add("formno", Me._formno)
        dict.Add("userno", Me._userno)
        Return dict
    End Function

    ''' <summary>Fill Object From SQLDatareader</summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Int32))
        Dim fld As Int32 = 0
        ' Only columns listed in colidx are read, so a narrower query leaves the other fields as
        ' they were; colidx maps a column name to its ordinal in reader.
        If colidx.TryGetValue("form_user_no", fld) Then
            ' A NULL key column leaves form_user_no at 0; the nullable keys below become Nothing.
            If reader.IsDBNull(fld) Then Me._form_user_no = Nothing Else Me._form_user_no = reader.GetInt32(fld)
        End If
        If colidx.TryGetValue("formno", fld) Then
            If reader.IsDBNull(fld) Then Me._formno = Nothing Else Me._formno = reader.GetInt32(fld)
        End If
        If colidx.TryGetValue("userno", fld) Then
            If reader.IsDBNull(fld) Then Me._userno = Nothing Else Me._userno = reader.GetInt32(fld)
        End If
    End Sub

#End Region

#Region " Methods "

#End Region 'Methods

#Region " Helper Methods/Properties "

#End Region

End Class
End Namespace
