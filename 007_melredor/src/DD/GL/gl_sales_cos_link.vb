' Holds one row of the GL_SALES_COS_LINK table, keyed by linkno, with two nullable Glaccount
' numbers (cost-of-sales and sales), a grouping description and a sort value. Each setter passes
' the new value through PropertyModify, stores it only when it differs, and then calls
' PropertyHasChanged. The two account setters also map 0 to Nothing and can check through the _ddx
' context that the account exists. Each account number has a Glaccount object that is loaded on
' demand and dropped whenever the number changes. _FromDictionary, _ToDictionary and
' _FromSQLReader move raw column values by column name and write the fields directly.
Imports melredor.GL
Imports System.Runtime.Serialization
Namespace DD.GL
<Serializable()> _
<DataContract()> _
Public Class Gl_Sales_Cos_Link
    Inherits DDBase
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "GL_SALES_COS_LINK"
        End Get
    End Property
    ''' <summary>
    ''' Exposes the key as Object for generic code; setting it goes through the linkno setter, so
    ''' PropertyModify and change notification still apply.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return linkno
        End Get
        Set(ByVal value As Object)
            linkno = value
        End Set
    End Property
    ''' <summary>
    ''' Must match the "linkno" key used by the dictionary and reader methods below.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "linkno"
        End Get
    End Property
    Private _linkno As Integer
    ''' <summary>
    ''' Plain text form of the key, for example 42 gives "42".
    ''' </summary>
    ReadOnly Property linkno_NiceID As String
        Get
            Return linkno.ToString
        End Get
    End Property
    <DataMember()> _
   Public Overridable Property linkno() As Integer
        Get
            Return _linkno
        End Get
        Set(ByVal Value As Integer)
            Dim hadchange As Boolean = False
            ' The value returned by PropertyModify is the one compared and stored, so it can
            ' differ from what the caller passed.
            Value = PropertyModify("linkno", Value)
            If _linkno <> Value Then hadchange = True
            If hadchange Then
                _linkno = Value
                PropertyHasChanged("linkno")
            End If
        End Set
    End Property
    Private _cosaccountno As Integer?
    <DataMember()> _
   Public Overridable Property cosaccountno() As Integer?
        Get
            Return _cosaccountno
        End Get
        Set(ByVal Value As Integer?)
            ' Zero means no account, so assigning 0 clears the link exactly as assigning Nothing
            ' does.
            If Value = 0 Then Value = Nothing
            Dim hadchange As Boolean = False
            Value = PropertyModify("cosaccountno", Value)
            ' Handles Nothing separately because Value.Equals cannot be called on Nothing; going
            ' from Nothing to Nothing is not a change.
            If Value Is Nothing Then
                If _cosaccountno IsNot Nothing Then hadchange = True
            ElseIf Not Value.Equals(_cosaccountno) Then
                hadchange = True
            End If
            If hadchange Then
                ' The existence check runs only when a context is attached, it is not loading, and
                ' __checkForeignExists is on. It throws before any field is touched, so a failed
                ' assignment keeps the old number and cached object.
                If _ddx IsNot Nothing Then
                    If Value IsNot Nothing AndAlso _ddx._loading = False And __checkForeignExists = True Then
                        If Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(Value) Then
                            Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Sales_Cos_Link]", Value))
                        End If
                    End If
                End If
                ' Drops the cached account so the next Cosaccount access loads the row for the new
                ' number instead of returning the old one.
                _Cosaccount = Nothing
                _cosaccountno = Value
                PropertyHasChanged("cosaccountno")
            End If
        End Set
    End Property
    ReadOnly Property cosaccountno_NiceID As String
        Get
            ' Returns Nothing rather than an empty string when no account is linked.
            If cosaccountno Is Nothing Then Return Nothing
            Return cosaccountno.ToString
        End Get
    End Property
    <System.ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <IgnoreDataMember()> _
   Public Overridable ReadOnly Property Cosaccount() As Global.melredor.GL.Glaccount
        Get
            ' An unset number returns Nothing without a load. With __AutoLoad a missing object is
            ' loaded on first access; otherwise callers must call loadCosaccount first. With no
            ' context, loadCosaccount returns quietly and this getter gives Nothing.
            If Not _cosaccountno.HasValue Then Return Nothing
            If _Cosaccount Is Nothing Then
                If __AutoLoad Then
                    loadCosaccount()
                Else
                    Throw New Exception("Attempted to access Cosaccount before calling loadCosaccount [GLACCOUNT]")
                End If
            End If
            Return _Cosaccount
        End Get
    End Property
    Private _Cosaccount As Global.melredor.GL.Glaccount = Nothing
    ''' <summary>
    ''' Reports only whether an object is held in memory, not whether an account number is set.
    ''' </summary>
    Function isloadedCosaccount() As Boolean
        If _Cosaccount Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' After this, the next Cosaccount access loads again or throws, depending on __AutoLoad.
    ''' </summary>
    Sub unloadCosaccount()
        _Cosaccount = Nothing
    End Sub
   ''' <summary>
   ''' reload forces a fresh fetch even when a matching object is held, and cached chooses the
   ''' context's cached loader over a direct load.
   ''' </summary>
   Sub loadCosaccount(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadCosaccount")
            End If
        End If
        If _cosaccountno Is Nothing Then
            _Cosaccount = Nothing
            Return
        End If
        ' The held object is kept only if its key still equals the number. For example, with a
        ' held key of 7 and a number of 9, the account is fetched again.
        If _Cosaccount IsNot Nothing AndAlso reload = False Then
            If _Cosaccount Is Nothing OrElse _Cosaccount.__primarykey <> _cosaccountno Then
                'do nothing - will reload
            Else
                Return 'do not reload
            End If
        End If
        If cached Then
            _Cosaccount = ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_cosaccountno)
        Else
            _Cosaccount = ddx.Load(Of Global.melredor.GL.Glaccount)(_cosaccountno)
        End If
    End Sub

   ''' <summary>
   ''' Sets the object and the number together without PropertyModify or the existence check, and
   ''' raises the change under "cosaccountno". With number 5 and ob keyed 5 nothing is raised, even
   ''' for a different instance; with ob keyed 8 the number becomes 8 and the change is raised.
   ''' </summary>
   Sub setCosaccount(ByVal ob As Global.melredor.GL.Glaccount)
        Dim hadchange As Boolean
        If isloadedCosaccount() Then
            ' Cosaccount is read only when already loaded, so this comparison never triggers a
            ' load.
            If Cosaccount IsNot ob Then hadchange = True Else hadchange = False
        Else : hadchange = True
        End If
        _Cosaccount = ob
        If ob Is Nothing Then
            ' Clearing to Nothing raises a change only if the earlier comparison found the object
            ' differed or none was loaded.
            _cosaccountno = Nothing
        Else
            If _cosaccountno IsNot Nothing AndAlso _cosaccountno = ob.__primarykey Then hadchange = False Else _cosaccountno = ob.__primarykey : hadchange = True
        End If
        If hadchange Then
            PropertyHasChanged("cosaccountno")
        End If
    End Sub
    Private _groupingdescription As String

    <DataMember()> _
   Public Overridable Property groupingdescription() As String
        Get
            Return _groupingdescription
        End Get
        Set(ByVal Value As String)
            Dim hadchange As Boolean = False
            ' Descriptions longer than 150 characters are cut to their first 150, and the cut
            ' counts as a change.
            If Value IsNot Nothing AndAlso Value.Length > 150 Then Value = Value.Substring(0, 150) : hadchange = True
            Value = PropertyModify("groupingdescription", Value)
            If Value Is Nothing Then
                If _groupingdescription IsNot Nothing Then hadchange = True
            ElseIf Not Value.Equals(_groupingdescription) Then
                hadchange = True
            End If
            If hadchange Then
                _groupingdescription = Value
                PropertyHasChanged("groupingdescription")
            End If
        End Set
    End Property
    Private _salesaccountno As Integer?
    <DataMember()> _
   Public Overridable Property salesaccountno() As Integer?
        Get
            Return _salesaccountno
        End Get
        Set(ByVal Value As Integer?)
            ' Follows the same 0-to-Nothing, existence-check and cache-clearing rules as
            ' cosaccountno.
            If Value = 0 Then Value = Nothing
            Dim hadchange As Boolean = False
            Value = PropertyModify("salesaccountno", Value)
            If Value Is Nothing Then
                If _salesaccountno IsNot Nothing Then hadchange = True
            ElseIf Not Value.Equals(_salesaccountno) Then
                hadchange = True
            End If
            If hadchange Then
                If _ddx IsNot Nothing Then
                    If Value IsNot Nothing AndAlso _ddx._loading = False And __checkForeignExists = True Then
                        If Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(Value) Then
                            Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Sales_Cos_Link]", Value))
                        End If
                    End If
                End If
                ' Forces Salesaccount to load the row for the new number on next access.
                _Salesaccount = Nothing
                _salesaccountno = Value
                PropertyHasChanged("salesaccountno")
            End If
        End Set
    End Property
    ReadOnly Property salesaccountno_NiceID As String
        Get
            If salesaccountno Is Nothing Then Return Nothing
            Return salesaccountno.ToString
        End Get
    End Property
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    <IgnoreDataMember()> _
   Public Overridable ReadOnly Property Salesaccount() As Global.melredor.GL.Glaccount
        Get
            ' Same lazy-load rules as Cosaccount: Nothing when unset, auto-load when allowed,
            ' otherwise an exception.
            If Not _salesaccountno.HasValue Then Return Nothing
            If _Salesaccount Is Nothing Then
                If __AutoLoad Then
                    loadSalesaccount()
                Else
                    Throw New Exception("Attempted to access Salesaccount before calling loadSalesaccount [GLACCOUNT]")
                End If
            End If
            Return _Salesaccount
        End Get
    End Property
    Private _Salesaccount As Global.melredor.GL.Glaccount = Nothing
    Function isloadedSalesaccount() As Boolean
        If _Salesaccount Is Nothing Then Return False
        Return True
    End Function

    Sub unloadSalesaccount()
        _Salesaccount = Nothing
    End Sub
   Sub loadSalesaccount(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadSalesaccount")
            End If
        End If
        If _salesaccountno Is Nothing Then
            _Salesaccount = Nothing
            Return
        End If
        ' As in loadCosaccount, the held object is reused only when reload is false and its key
        ' equals the current number.
        If _Salesaccount IsNot Nothing AndAlso reload = False Then
            If _Salesaccount Is Nothing OrElse _Salesaccount.__primarykey <> _salesaccountno Then
                'do nothing - will reload
            Else
                Return 'do not reload
            End If
        End If
        If cached Then
            _Salesaccount = ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_salesaccountno)
        Else
            _Salesaccount = ddx.Load(Of Global.melredor.GL.Glaccount)(_salesaccountno)
        End If
    End Sub

   ''' <summary>
   ''' Mirrors setCosaccount: it assigns object and number together and notifies under
   ''' "salesaccountno" only when the number or the held object changed.
   ''' </summary>
   Sub setSalesaccount(ByVal ob As Global.melredor.GL.Glaccount)
        Dim hadchange As Boolean
        If isloadedSalesaccount() Then
            If Salesaccount IsNot ob Then hadchange = True Else hadchange = False
        Else : hadchange = True
        End If
        _Salesaccount = ob
        If ob Is Nothing Then
            _salesaccountno = Nothing
        Else
            If _salesaccountno IsNot Nothing AndAlso _salesaccountno = ob.__primarykey Then hadchange = False Else _salesaccountno = ob.__primarykey : hadchange = True
        End If
        If hadchange Then
            PropertyHasChanged("salesaccountno")
        End If
    End Sub
    Private _sorter As Integer

    <DataMember()> _
   Public Overridable Property sorter() As Integer
        Get
            Return _sorter
        End Get
        Set(ByVal Value As Integer)
            Dim hadchange As Boolean = False
            Value = PropertyModify("sorter", Value)
            ' Notifies only on a real difference, after PropertyModify has had a chance to adjust
            ' the value.
            If _sorter <> Value Then hadchange = True
            If hadchange Then
                _sorter = Value
                PropertyHasChanged("sorter")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each accepted dictionary key to its expected type for SanitizeDictionary; the account
    ''' keys appear in both lower and capitalised form, each as Integer?.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(5)
        dict("linkno") = GetType(Integer)
        dict("cosaccount") = GetType(Integer?)
        dict("Cosaccount") = GetType(Integer?)
        dict("groupingdescription") = GetType(String)
        dict("salesaccount") = GetType(Integer?)
        dict("Salesaccount") = GetType(Integer?)
        dict("sorter") = GetType(Integer)
        Return dict
    End Function
    ''' <summary>
    ''' Shared, so a dictionary can be cleaned before any instance exists.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes the fields directly, so there is no PropertyModify call, no change notification, no
    ''' existence check and no clearing of held account objects. Keys that are absent leave their
    ''' field unchanged, and DBNull clears it. The account keys are the column names cosaccount and
    ''' salesaccount, not the property names.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim v As Object = Nothing
        If dict.TryGetValue("linkno", v) Then
            If v Is DBNull.Value Then
                ' Assigning Nothing to an Integer field stores 0.
                _linkno = Nothing
            Else
                _linkno = CInt(v)
            End If
        End If
        If dict.TryGetValue("cosaccount", v) Then
            If v Is DBNull.Value Then
                _cosaccountno = Nothing
            Else
                ' The Object value is converted implicitly to Integer?, so it must hold something
                ' convertible to an integer.
                _cosaccountno = v
            End If
        End If
        If dict.TryGetValue("groupingdescription", v) Then
            If v Is DBNull.Value Then
                _groupingdescription = Nothing
            Else
                _groupingdescription = CStr(v)
            End If
        End If
        If dict.TryGetValue("salesaccount", v) Then
            If v Is DBNull.Value Then
                _salesaccountno = Nothing
            Else
                _salesaccountno = v
            End If
        End If
        If dict.TryGetValue("sorter", v) Then
            If v Is DBNull.Value Then
                _sorter = Nothing
            Else
                _sorter = CInt(v)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same column-name keys that _FromDictionary reads, so a round trip restores every
    ''' field; unset accounts are stored as empty Integer? values.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(5)
        dict("linkno") = _linkno
        dict("cosaccount") = _cosaccountno
        dict("groupingdescription") = _groupingdescription
        dict("salesaccount") = _salesaccountno
        dict("sorter") = _sorter
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps a column name to its reader ordinal, and columns missing from the result set are
    ''' skipped. Values are read with GetInt32 and GetString, so the column types must match or the
    ''' reader throws.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = Nothing
        If colidx.TryGetValue("linkno", idx) Then
            If reader.IsDBNull(idx) Then
                _linkno = Nothing
            Else
                _linkno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("cosaccount", idx) Then
            If reader.IsDBNull(idx) Then
                _cosaccountno = Nothing
            Else
                _cosaccountno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("groupingdescription", idx) Then
            If reader.IsDBNull(idx) Then
                _groupingdescription = Nothing
            Else
                _groupingdescription = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("salesaccount", idx) Then
            If reader.IsDBNull(idx) Then
                _salesaccountno = Nothing
            Else
                _salesaccountno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("sorter", idx) Then
            If reader.IsDBNull(idx) Then
                ' A NULL sorter column becomes 0, since the field is a plain Integer.
                _sorter = Nothing
            Else
                _sorter = reader.GetInt32(idx)
            End If
        End If
    End Sub
End Class
End Namespace
