Imports System.Collections.Concurrent
Imports AppCore

''' <summary>
''' Abstract per-session context. It holds a private cache and the default lookups. Subclasses
''' supply Load, which every lookup here goes through.
''' </summary>
Public MustInherit Class BaseMelreDorContext

    ''' <summary>
    ''' This the main application class. It is never referenced directly, but provided by the app to the dataobject via DDX. (MelreDorContext)
    ''' </summary>
    ''' <remarks></remarks>
    Dim _Application As AppClass

    ''' <summary>
    ''' Retrieves an object from the database.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="prikey"></param>
    ''' <returns>object from database</returns>
    ''' <remarks>T is a DDBase Object, can be anything that stores information in the Database structure. prikey is the same type as the dataobjects PrimaryKey property.</remarks>
    Public MustOverride Function Load(Of T As {New, DDbase})(ByVal prikey As Object) As T

    ''' <summary>
    ''' This is Initialized in New() to a value which identifies this dataobject and its cache partition. If the need arises to change Primary keys by changing cache keys, which would make the object permanently different in the cache,
    ''' then change this ID after making the primary key adjustment.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DDXID As String

    ''' <summary>
    ''' Initializes a dataobject
    ''' </summary>
    ''' <param name="app"></param>
    ''' <remarks>This is a base constructor. Implementations of the MelreDorContext will add variables and additional logic.</remarks>
    Public Sub New(ByVal app As AppClass)
        _Application = app
        ' Each context gets a new UUID, so two contexts never share the same DDXID.
        DDXID = AppCore.Utils.UUID()
    End Sub

    ''' <summary>
    ''' provides access to application level objects.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Application As AppClass
        Get
            Return _Application
        End Get
    End Property

    ''' <summary>
    ''' Provide access to the SmartConfig information.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Config As SmartConfig
        Get
            ' This has no guard for a missing Application, unlike IsDatabaseReadOnly. The default
            ' lookups below read Config, so they need Application to be set.
            Return _Application.siConfig
        End Get
    End Property

    ''' <summary>
    ''' This application (when read) is based on the contents of the token. This is important because the value is stored
    ''' inside the dataobject. This is a write once variable, based on the consisteny of the active user.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDatabaseReadOnly As Boolean
        Get
            ' A context built without an Application reports the database as writable.
            If _Application Is Nothing Then Return False
            Return _Application.IsDatabaseReadOnly
        End Get
    End Property


    ''' <summary>
    ''' This value shall be cached is need be.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DefaultBranchNo As Integer
        Get
            ' Order of precedence: a local branch above 0 wins, then the logged-in user's branch,
            ' then the configured default.
            If Config.Branch_Default_Local_No > 0 Then Return Config.Branch_Default_Local_No

            If Me.ActiveUser Is Nothing Then
                Return Me.Config.Branch_Default_No
            Else
                'exception because user default branch has movedthe possibility exists that the user was given access to a branch that is no longer default.
                If ActiveUser.branchno IsNot Nothing Then
                    Return ActiveUser.branchno
                Else
                    Return Me.Config.Branch_Default_No
                End If
            End If


        End Get
    End Property

    ''' <summary>
    ''' If the user is logged in, then the user default branch is applied. Then if the warehouse is not set it also returns the branch default warehouse.
    ''' 
    ''' If not logged in then the DefaultBranch is consulted.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DefaultWarehouseno As Integer
        Get
            ' A user's own warehouse comes first, then the default branch's warehouse. If neither
            ' is set this throws rather than returning 0. For a logged-in user, DefaultBranch is
            ' their own branch, through DefaultBranchNo.
            If ActiveUser Is Nothing Then
                If DefaultBranch.warehouseno IsNot Nothing Then
                    Return DefaultBranch.warehouseno
                Else
                    Throw New InvalidBizException("Warehouse For Default Branch Not Set")
                End If
            Else
                If ActiveUser.warehouseno IsNot Nothing Then
                    Return ActiveUser.warehouseno
                Else
                    If DefaultBranch.warehouseno IsNot Nothing Then
                        Return DefaultBranch.warehouseno

                    Else
                        Throw New InvalidBizException("Warehouse For Default Branch Not Set")
                    End If
                End If
            End If
        End Get
    End Property


    ''' <summary>
    ''' This value shall be cached is need be.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DefaultBranch As melredor.Common.C_Branches
        Get
            ' The key holds the branch number, for example "DefaultBranch-3". A different default
            ' branch is therefore loaded and cached on its own. The old entry stays until
            ' ClearCache.
            Dim ckey As String = $"DefaultBranch-{DefaultBranchNo}"
            Dim ob As melredor.Common.C_Branches = Nothing
            ' CacheTryGet returns True even for a stored Nothing, so whatever Load returned is
            ' reused until ClearCache.
            If CacheTryGet(ob, ckey) Then Return ob
            ob = Me.Load(Of melredor.Common.C_Branches)(DefaultBranchNo)
            CacheSet(ob, ckey)
            Return ob
        End Get
    End Property


    ''' <summary>
    ''' Sets the value from the main application context, whenever it changes.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ActiveUserNo As Integer
        Get
            ' This is read through to Application on every call and is never cached.
            Return Application.UserLoggedInNo
        End Get
    End Property


    Public ReadOnly Property ActiveUser As Employee.Employees
        Get
            Dim ckey As String = $"ActiveUser-{Application.UserLoggedInNo}"
            Dim ob As melredor.Employee.Employees = Nothing
            ' Unlike the other lookups, a cached Nothing is ignored here and the user is loaded
            ' again.
            If CacheTryGet(ob, ckey) Then
                If ob IsNot Nothing Then Return ob
            End If
            ' User number 0 means nobody is logged in. Nothing is returned and nothing is cached.
            If Application.UserLoggedInNo = 0 Then Return Nothing
            ob = Me.Load(Of melredor.Employee.Employees)(Application.UserLoggedInNo)
            ' The security group is loaded before caching, so every later read of the cached user
            ' already carries it.
            ob.loadSecuritygroup(False, False)
            CacheSet(ob, ckey)
            Return ob
        End Get
    End Property


    ''' <summary>
    ''' Cached on the Context
    ''' This value shall be cached is need be.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DefaultTaxSystem As melredor.common.C_Tax_System
        Get
            Dim ckey As String = $"DefaultTaxSystem-{Config.Tax_System}"
            Dim ob As melredor.Common.C_Tax_System = Nothing
            If CacheTryGet(ob, ckey) Then Return ob

            ob = Me.Load(Of melredor.Common.C_Tax_System)(Config.Tax_System)
            CacheSet(ob, ckey)
            Return ob
        End Get
    End Property

    ''' <summary>
    ''' This value shall be cached is need be.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DefaultCurrency As melredor.common.C_Currency
        Get
            ' The config value is read again on each call. A changed default currency number
            ' therefore gets its own cache entry.
            Dim ckey As String = $"DefaultCurrency-{Config.getConfigInt("app.currency.default")}"
            'first check cache
            Dim ob As melredor.Common.C_Currency = Nothing
            If CacheTryGet(ob, ckey) Then Return ob

            ob = Me.Load(Of melredor.Common.C_Currency)(Config.getConfigInt("app.currency.default"))
            CacheSet(ob, ckey)
            Return ob
        End Get
    End Property

    ''' <summary>
    ''' Created on first use by _cache and kept for the life of this context.
    ''' </summary>
    Dim __cache As ConcurrentDictionary(Of String, Object) = Nothing

    ''' <summary>
    ''' The currrent cache live in the dataobject context.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property _cache As ConcurrentDictionary(Of String, Object)
        Get
            If __cache Is Nothing Then
                __cache = New ConcurrentDictionary(Of String, Object)
            End If
            Return __cache
        End Get
    End Property

    ''' <summary>
    ''' Drops every entry, including the default lookups and the active user. Each is loaded again
    ''' on next access.
    ''' </summary>
    Public Sub ClearCache()
        _cache.Clear()
    End Sub

    ''' <summary>
    '''  Retrieves data on the cache stored on the DataObjectContext. Please see utils.getcachekey for 
    ''' </summary>
    ''' <param name="outvalue">variable which will have value of the fetched value, if it is found</param>
    ''' <param name="ckeyar">String array</param>
    ''' <returns>True / False</returns>
    Public Function CacheTryGet(ByRef outvalue As Object, ParamArray ckeyar() As String) As Boolean
        Dim key As String = Utils.getcachekey(ckeyar)
        If _cache.ContainsKey(key) Then
            outvalue = _cache(key)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function CacheContains(ParamArray ckeyar() As String) As Boolean
        Dim key As String = Utils.getcachekey(ckeyar)
        Return _cache.ContainsKey(key)
    End Function

    Public Function CacheGet(ParamArray ckeyar() As String) As Object
        Dim key As String = Utils.getcachekey(ckeyar)
        If CacheContains(key) Then
            Return _cache(key)
        Else
            Return Nothing
        End If
    End Function

    Public Sub CacheSet(ByVal ob As Object, ParamArray ckeyar() As String)
        Dim key As String = Utils.getcachekey(ckeyar)
        _cache(key) = ob
    End Sub

    ''' <summary>
    ''' A Nothing result cannot be told apart from a miss. While getta returns Nothing it runs again
    ''' on every call.
    ''' </summary>
    Public Function Cacher(getta As Func(Of Object), ParamArray ckeyar() As String) As Object
        Dim mycache As Object = CacheGet(ckeyar)
        If mycache IsNot Nothing Then Return mycache
        'item not found in the context, so fetch it.
        mycache = getta.Invoke()
        CacheSet(mycache, ckeyar)
        Return mycache
    End Function

End Class
