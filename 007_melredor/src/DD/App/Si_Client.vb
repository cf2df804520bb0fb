' Maps a row of the si_client table to an entity keyed by customerno, with a lazily loaded link to
' the Dbmaster customer record. customerno serves as both the primary key and the foreign key.
' Setting it clears the cached Customer, and setCustomer writes the key back from the object it is
' given. Scalar setters pass values through PropertyModify and raise PropertyHasChanged only when
' the stored value actually differs. _FromDictionary and _ToDictionary copy fields to and from
' dictionaries keyed by column name, and _Fields supplies the type map used for sanitizing.
Imports melredor.Customer
Imports FirebirdSql.Data.FirebirdClient
Namespace DD.App
Public Class Si_Client
    Inherits DDbase

#Region "DDL"
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "si_client"
        End Get
    End Property

    ''' <summary>
    ''' Reading returns the nullable customerno. Writing goes through the customerno setter, so zero
    ''' becomes Nothing and the foreign-key existence check applies.
    ''' </summary>
    Public Overrides Property __primarykey() As Object
        Get
            Return customerno
        End Get
        Set(value As Object)
            customerno = value
        End Set
    End Property

    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "customerno"
        End Get
    End Property

    Public Sub New()
    End Sub

#End Region

#Region "Properties"
    Private _Customer As Dbmaster = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnore()>
    <ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Customer() As Dbmaster
        Get
            ' With no key there is no customer, so this returns Nothing instead of loading or
            ' throwing.
            If customerno Is Nothing Then
                Return Nothing
            End If
            If _Customer Is Nothing Then
                ' loadCustomer exits early when _ddx is Nothing, so with autoload on, this can
                ' still return Nothing.
                If Me.__AutoLoad() Then
                    loadCustomer()
                Else
                    Throw New Exception("Attempted to access Customer before calling loadCustomer [si_client]")
                End If
            End If
            Return _Customer
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether a Dbmaster instance is cached, not whether customerno holds a value.
    ''' </summary>
    Public Function isloadedCustomer() As Boolean
        If _Customer Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub loadCustomer(Optional reload As Boolean = False, Optional cached As Boolean = False)

        ' Without a data context, autoloading objects skip loading silently, and all other objects
        ' get an exception.
        If _ddx Is Nothing Then
            If Me.__AutoLoad() = False Then
                Throw New Exception("_ddx DataContext not set - loadCustomer")
            Else
                Exit Sub
            End If
        End If

        If _customerno Is Nothing Then
            _Customer = Nothing
            Exit Sub
        End If

        ' Loads when nothing is cached, when reload is requested, or when the cached customer's
        ' key no longer matches _customerno. For example, a cached customer with key 3 is replaced
        ' once _customerno holds 7.
        If _Customer Is Nothing OrElse reload OrElse _Customer.__primarykey <> _customerno Then
            If cached Then
                _Customer = _ddx.LoadCached(Of Dbmaster)(_customerno)
            Else
                _Customer = _ddx.Load(Of Dbmaster)(_customerno)
            End If

        End If


    End Sub

    Public Sub setCustomer(ob As Dbmaster)
        Dim changed As Boolean
        ' Me.Customer is read only when a customer is already cached, so the getter cannot trigger
        ' a load or throw here.
        If isloadedCustomer() Then
            If Me.Customer IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If

        ' Writes the backing fields directly, bypassing the customerno setter, so there is no
        ' zero-to-Nothing rule and no Exists check.
        _Customer = ob

        If ob Is Nothing Then
            _customerno = Nothing
        Else
            ' A different instance with the same key is not treated as a change. For example, with
            ' customerno 5 and ob.__primarykey 5, changed ends up False and no notification is
            ' raised.
            If _customerno IsNot Nothing AndAlso _customerno = ob.__primarykey Then
                changed = False
            Else
                _customerno = ob.__primarykey
                changed = True
            End If
        End If

        If changed Then
            PropertyHasChanged("customerno")
        End If


    End Sub
    Private _customerno As Nullable(Of Integer)
    Public Overridable Property customerno As Nullable(Of Integer)
        Get
            Return _customerno
        End Get
        Set(value As Nullable(Of Integer))

            ' Zero means "no customer", so assigning 0 stores Nothing.
            If value = 0 Then value = Nothing

            ' Nullable equality yields Nothing when either side is Nothing, and If treats that as
            ' False. So this exits only when both sides hold equal values; any assignment
            ' involving Nothing proceeds and raises a change.
            If _customerno = value Then Exit Property

            If Me._ddx IsNot Nothing Then
                ' The database existence check is skipped while the context is loading, or when
                ' __checkForeignExists is off.
                If value IsNot Nothing AndAlso (Me._ddx._loading = False And Me.__checkForeignExists) Then
                    If Me._ddx.Exists(Of melredor.Customer.Dbmaster)(value) = False Then
                        Throw New DatabaseNotFoundException(String.Format("Customer #{0} Does Not Exist In Database [si_client]", value))
                    End If
                End If
            End If


            _customerno = value
            ' Drops the cached customer so the next access loads the record for the new key.
            _Customer = Nothing
            PropertyHasChanged("customerno")
        End Set
    End Property

    Private _clientid As String
    Public Overridable Property clientid As String
        Get
            Return _clientid
        End Get
        Set(value As String)
            Dim changed As Boolean = False

            ' Truncating to 255 characters counts as a change even if the truncated text equals
            ' the stored value.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = Left(value, 255)
                changed = True
            End If


            ' PropertyModify may rewrite the value, so the comparison below uses its result.
            value = PropertyModify("clientid", value)

            ' VB string <> treats Nothing and "" as equal, so switching between them alone does
            ' not register a change.
            If _clientid <> value Then
                changed = True
            End If
            If changed Then
                _clientid = value
                PropertyHasChanged("clientid")
            End If
        End Set
    End Property

    Private _fecount As Integer
    Public Overridable Property fecount As Integer
        Get
            Return _fecount
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            ' The modified value, not the raw argument, decides whether a change is recorded.
            value = PropertyModify("fecount", value)

            If _fecount <> value Then
                changed = True
            End If
            If changed Then
                _fecount = value
                PropertyHasChanged("fecount")
            End If
        End Set
    End Property

    Private _is_suspended As Boolean
    Public Overridable Property is_suspended As Boolean
        Get
            Return _is_suspended
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False

            value = PropertyModify("is_suspended", value)

            If _is_suspended <> value Then
                changed = True
            End If
            If changed Then
                _is_suspended = value
                PropertyHasChanged("is_suspended")
            End If
        End Set
    End Property

    Private _program_version_datetime As Nullable(Of DateTime)
    Public Overridable Property program_version_datetime As Nullable(Of DateTime)
        Get
            Return _program_version_datetime
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False

            value = PropertyModify("program_version_datetime", value)

            ' Nullable dates are compared explicitly because <> on a Nullable yields Nothing when
            ' one side is empty. Nothing-to-Nothing is no change, and Nothing-to-value or
            ' value-to-Nothing is a change.
            If value Is Nothing Then
                If _program_version_datetime IsNot Nothing Then changed = True
            Else
                If value.Equals(_program_version_datetime) = False Then changed = True
            End If
            If changed Then
                _program_version_datetime = value
                PropertyHasChanged("program_version_datetime")
            End If
        End Set
    End Property

    Private _servercount As Integer
    Public Overridable Property servercount As Integer
        Get
            Return _servercount
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = PropertyModify("servercount", value)

            If _servercount <> value Then
                changed = True
            End If
            If changed Then
                _servercount = value
                PropertyHasChanged("servercount")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Maps each column name to its .NET type so SanitizeDictionary can check incoming values.
    ''' Assigning the same key twice leaves a single entry.
    ''' </summary>
    Private Shared Shadows Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)
        ret("customerno") = GetType(Nullable(Of Integer))
        ret("customerno") = GetType(Nullable(Of Integer))
        ret("clientid") = GetType(String)
        ret("fecount") = GetType(Integer)
        ret("is_suspended") = GetType(Boolean)
        ret("program_version_datetime") = GetType(Nullable(Of DateTime))
        ret("servercount") = GetType(Integer)

        Return ret
    End Function


    ''' <summary>
    ''' Delegates to the base SanitizeDictionary, passing this type's field map.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Only keys present in dict are applied, and each one goes through its public setter, so
    ''' truncation, foreign-key checks and change notifications all run. DBNull becomes Nothing,
    ''' which the Integer and Boolean setters receive as 0 and False.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim o As Object = Nothing

        ' customerno is applied first, so a failed existence check throws before any other field
        ' is assigned.
        If dict.ContainsKey("customerno") Then
            o = dict("customerno")
            If o Is DBNull.Value Then o = Nothing
            Me.customerno = o

        End If
        If dict.ContainsKey("clientid") Then
            o = dict("clientid")
            If o Is DBNull.Value Then o = Nothing
            Me.clientid = o

        End If
        If dict.ContainsKey("fecount") Then
            o = dict("fecount")
            If o Is DBNull.Value Then o = Nothing
            Me.fecount = o

        End If
        If dict.ContainsKey("is_suspended") Then
            o = dict("is_suspended")
            If o Is DBNull.Value Then o = Nothing
            Me.is_suspended = o

        End If
        If dict.ContainsKey("program_version_datetime") Then
            o = dict("program_version_datetime")
            If o Is DBNull.Value Then o = Nothing
            Me.program_version_datetime = o

        End If
        If dict.ContainsKey("servercount") Then
            o = dict("servercount")
            If o Is DBNull.Value Then o = Nothing
            Me.servercount = o

        End If


    End Sub

    ''' <summary>
    ''' Nullable fields come back as Nothing rather than DBNull, with one entry per column name
    ''' listed in _Fields.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)
        ret("customerno") = Me.customerno()
        ret("clientid") = Me.clientid()
        ret("fecount") = Me.fecount()
        ret("is_suspended") = Me.is_suspended()
        ret("program_version_datetime") = Me.program_version_datetime()
        ret("servercount") = Me.servercount()

        Return ret

    End Function
#End Region
End Class
End Namespace
