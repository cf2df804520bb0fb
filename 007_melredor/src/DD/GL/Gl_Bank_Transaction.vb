' Maps one row of the GL_BANK_TRANSACTION table onto a DDbase entity. Each column has a backing
' field and a property whose setter normalizes the value, passes it through PropertyModify, and
' calls PropertyHasChanged only when the stored value actually differs. Normalizing means
' truncating strings to 255 characters, clamping amount, and turning a bank number of 0 into no
' bank. The bankno column is a foreign key to Gl_Bank; the related Bank object is cached, loaded
' on demand through the _ddx context, and reset whenever the key changes through the bankno
' setter. Rows come in through _FromSQLReader or _FromDictionary, which write the backing fields
' directly and so skip the setters' checks and notifications, and go out through _ToDictionary.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace DD.GL


    '''<summary>
    ''' GL_BANK_TRANSACTION [Database Table]
    '''</summary>
    <Serializable(), DataContractAttribute()> _
    Public Class Gl_Bank_Transaction
        Inherits DDbase

#Region " Base Methods / Variables "

        ''' <summary>
        ''' Cached Gl_Bank for the current _bankno; Nothing means not loaded yet, or no bank set.
        ''' The bankno setter resets it, but _FromDictionary and _FromSQLReader do not.
        ''' </summary>
        Private _Bank As melredor.GL.Gl_Bank = Nothing
        
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "GL_BANK_TRANSACTION"
            End Get
        End Property


        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return banktransno
            End Get
            Set(value As Object)
                ' Assigning the Object goes through the banktransno setter, so it is converted to
                ' Integer, passed through PropertyModify and reported via PropertyHasChanged like
                ' any other edit.
                banktransno = value
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "banktransno"
            End Get
        End Property


#End Region

#Region " Primary Key "

        ''' <summary>
        ''' An unset key is 0 for an Integer, so this returns "0" rather than Nothing.
        ''' </summary>
        Public ReadOnly Property banktransno_NiceID As String
            Get
                Return banktransno.ToString()
            End Get
        End Property
    
#End Region

#Region " Table Fields "

        <DataMemberAttribute()> _
        Public Overridable Property banktransno() As Integer
            Get
                Return _banktransno
            End Get
            Set(value As Integer)
                Dim haschanged As Boolean = False
                ' Whatever PropertyModify returns is what gets stored, so it can replace the
                ' caller's value before the comparison below.
                value = CInt(PropertyModify("banktransno", value))

                ' The change is only raised when the value differs: setting 7 on a record already
                ' holding 7 leaves the field and its change state untouched.
                If _banktransno <> value Then haschanged = True

                If haschanged Then
                    _banktransno = value
                    PropertyHasChanged("banktransno")
                End If
            End Set
        End Property
        Private _banktransno As Integer

        '''<summary>
        ''' INT(4)
        '''</summary>
        <DataMemberAttribute()> _
        Public Overridable Property bankno() As Nullable(Of Integer)
            Get
                Return _bankno
            End Get
            Set(value As Nullable(Of Integer))
                ' A bank number of 0 is treated as no bank: setting 0 stores Nothing and clears
                ' the link. Comparing Nothing with 0 yields Nothing, which If treats as False, so
                ' a Nothing value passes through unchanged.
                If value = 0 Then value = Nothing
                Dim haschanged As Boolean = False
                value = CType(PropertyModify("bankno", value), Nullable(Of Integer))

                ' Null-aware comparison: Nothing to Nothing is no change, and a value to Nothing
                ' counts as a change only if a value was stored.
                If Not value.HasValue Then
                    If _bankno.HasValue Then haschanged = True
                Else
                    If Not value.Equals(_bankno) Then haschanged = True
                End If

                If haschanged Then
                    ' The foreign-key existence check runs only when a context is attached, the
                    ' new value is not Nothing, the context is not loading, and
                    ' __checkForeignExists is set. It throws before any field is touched, so a
                    ' missing GL_BANK leaves the old key and cached Bank in place.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Gl_Bank)(value) Then Throw New DatabaseNotFoundException(String.Format("GL_BANK #{0} Does Not Exist In Database [Gl_Bank_Transaction]", value))
                    ' Drops the cached Bank so the next access loads the object matching the new
                    ' key instead of the old one.
                    _Bank = Nothing
                    _bankno = value
                    PropertyHasChanged("bankno")
                End If
            End Set
        End Property
        Private _bankno As Nullable(Of Integer)

        '''<summary>
        ''' Virtual Property to retrieve FK Object.<p></p>
        ''' * GL_BANK [gl_bank.bankno - bankno]
        '''</summary>
        <System.ComponentModel.Browsable(True), IgnoreDataMember(), _
        Newtonsoft.Json.JsonIgnore()> _
        Public Overridable ReadOnly Property Bank() As melredor.GL.Gl_Bank
            Get
                ' With no bank number there is nothing to load, so this returns Nothing without
                ' touching the context.
                If Not _bankno.HasValue Then Return Nothing
                If _Bank Is Nothing Then
                    ' Lazy loading happens here only when __AutoLoad is on. loadBank exits quietly
                    ' when no context is attached, so Bank can still return Nothing even though
                    ' bankno has a value.
                    If __AutoLoad Then
                        Me.loadBank()
                    Else
                        ' Without auto-load, callers must call loadBank (or setBank) first,
                        ' otherwise every access to Bank throws.
                        Throw New Exception("Attempted to access Bank before calling loadBank [GL_BANK]")
                    End If
                End If
                Return _Bank
            End Get
        End Property

        '''<summary>
        ''' Nice ID for Foreign Key [GL_BANK] which displays as "{bankno}"
        '''</summary>
        Public ReadOnly Property bankno_NiceID As String
            Get
                If Not bankno.HasValue Then Return Nothing
                Return bankno.ToString()
            End Get
        End Property

    
        '''<summary>
        ''' check if "Bank" object has been loaded - meaning it exists either in the database (if hasDBrecord) or in memory (if new record)
        '''</summary>
        Public Function isloadedBank() As Boolean
            ' Only checks whether a reference is cached; it does not verify that it matches the
            ' current bankno.
            If _Bank Is Nothing Then Return False

            Return True
        End Function
        '''<summary>
        ''' unloads a linked "Bank" object from memory to free up used memory (Careful if only one instance [new record] - that will be deleted)
        '''</summary>
        Public Sub unloadBank()
            ' After this, the next Bank access reloads through the context, or throws if
            ' __AutoLoad is off.
            _Bank = Nothing
        End Sub

        '''<summary>
        ''' Load a linked "Bank" object
        '''</summary>
        '''<param name="reload">Already Loaded? Default is False, which won't reload if _Bank object is loaded</param>
        Public Sub loadBank(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                ' With auto-load on, a missing context is tolerated and nothing is loaded; with it
                ' off, calling loadBank without a context is an error.
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadBank")
                End If
            End If

            ' No key means no related row, so any stale cached object is cleared as well.
            If Not _bankno.HasValue Then
                _Bank = Nothing
                Exit Sub
            End If
            ' Skips the query when an object is already cached, no reload is requested, and the
            ' cached object's primary key equals _bankno. Otherwise the object is fetched again,
            ' so a cache left stale by _FromDictionary is replaced.
            If Not _Bank Is Nothing AndAlso Not reload AndAlso (_Bank Is Nothing OrElse _
                                                                Not _Bank.__primarykey <> _bankno) Then Exit Sub

            ' cached selects the context's LoadCached instead of Load; the result replaces _Bank
            ' either way.
            If cached Then
                _Bank = ddx.LoadCached(Of melredor.GL.Gl_Bank)(_bankno)
            Else
                _Bank = ddx.Load(Of melredor.GL.Gl_Bank)(_bankno)
            End If
        End Sub
        ''' <summary>
        ''' Links a Bank object directly and derives bankno from its primary key. This bypasses
        ''' PropertyModify and the existence check that the bankno setter performs.
        ''' </summary>
        Public Sub setBank(ob As melredor.GL.Gl_Bank)
            Dim haschanged As Boolean
            ' First guess at a change: true if no Bank was cached or a different instance is
            ' passed. The key comparison below can still override it.
            If isloadedBank() Then
                If Me.Bank IsNot ob Then
                    haschanged = True
                Else
                    haschanged = False
                End If
            Else
                haschanged = True
            End If

            ' The passed object is cached as-is, even when its key equals the current one.
            _Bank = ob
            If ob Is Nothing Then
                _bankno = Nothing
            ElseIf _bankno.HasValue AndAlso _bankno = ob.__primarykey Then
                ' Same key as before means no change to report. For example, with bankno 5 and
                ' nothing loaded, setBank with a bank whose key is 5 caches it and raises nothing.
                haschanged = False
            Else
                _bankno = Convert.ToInt32(ob.__primarykey)
                haschanged = True
            End If

            ' Passing Nothing clears bankno, but reports a change only if a different Bank
            ' instance had been cached or none was loaded.
            If haschanged Then PropertyHasChanged("bankno")
        End Sub


        '''<summary>
        ''' DATE(4)
        '''</summary>
        <DataMemberAttribute()> _
        Public Overridable Property datum() As Nullable(Of Date)
            Get
                Return _datum
            End Get
            Set(value As Nullable(Of Date))
                Dim haschanged As Boolean = False
                ' Same pattern as bankno without the 0 rule: a Nothing date is allowed and only a
                ' real difference is reported.
                value = CType(PropertyModify("datum", value), Nullable(Of Date))

                If Not value.HasValue Then
                    If _datum.HasValue Then haschanged = True
                Else
                    If Not value.Equals(_datum) Then haschanged = True
                End If

                If haschanged Then
                    _datum = value
                    PropertyHasChanged("datum")
                End If
            End Set
        End Property
        Private _datum As Nullable(Of Date)


        '''<summary>
        ''' VARCHAR(255)
        '''</summary>
        <DataMemberAttribute()> _
        Public Overridable Property transactionid() As String
            Get
                Return _transactionid
            End Get
            Set(value As String)
                Dim haschanged As Boolean = False
                ' Values longer than the VARCHAR(255) column keep only their first 255 characters.
                ' A truncated value always counts as changed, even if the stored text already
                ' equals that prefix.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
                ' PropertyModify sees the already truncated string, and its result is not
                ' truncated again.
                value = CStr(PropertyModify("transactionid", value))
                ' Equals is case- and culture-sensitive ordinal comparison, so "ABC" replacing
                ' "abc" counts as a change.
                If value Is Nothing Then
                    If _transactionid IsNot Nothing Then haschanged = True
                ElseIf Not value.Equals(_transactionid) Then
                    haschanged = True
                End If

                If haschanged Then
                    _transactionid = value
                    PropertyHasChanged("transactionid")
                End If
            End Set
        End Property
        Private _transactionid As String


        '''<summary>
        ''' VARCHAR(255)
        '''</summary>
        <DataMemberAttribute()> _
        Public Overridable Property transactionhash() As String
            Get
                Return _transactionhash
            End Get
            Set(value As String)
                Dim haschanged As Boolean = False
                ' Same truncate-then-compare rules as transactionid.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
                value = CStr(PropertyModify("transactionhash", value))
                If value Is Nothing Then
                    If _transactionhash IsNot Nothing Then haschanged = True
                ElseIf Not value.Equals(_transactionhash) Then
                    haschanged = True
                End If

                If haschanged Then
                    _transactionhash = value
                    PropertyHasChanged("transactionhash")
                End If
            End Set
        End Property
        Private _transactionhash As String


        '''<summary>
        ''' DECIMAL(12)
        '''</summary>
        <DataMemberAttribute()> _
        Public Overridable Property amount() As Decimal
            Get
                Return _amount
            End Get
            Set(value As Decimal)
                Dim haschanged As Boolean = False
                ' Values above the bound that Main gives for precision 12, scale 2 are cut down to
                ' that bound, except while the context is loading.
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' During loading the value is kept as read so stored data is not altered;
                    ' outside loading, or with no context, it is clamped.
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                ' The lower bound is applied the same way, so an edited amount always lands inside
                ' the column's range.
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                ' The clamped amount is what PropertyModify receives.
                value = CDec(PropertyModify("amount", value))

                ' Decimal equality ignores trailing zeros, so setting 10.50 over 10.5 is not a
                ' change.
                If _amount <> value Then haschanged = True

                If haschanged Then
                    _amount = value
                    PropertyHasChanged("amount")
                End If
            End Set
        End Property
        Private _amount As Decimal


        '''<summary>
        ''' VARCHAR(255)
        '''</summary>
        <DataMemberAttribute()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(value As String)
                Dim haschanged As Boolean = False
                ' Same truncate-then-compare rules as transactionid.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
                value = CStr(PropertyModify("description", value))
                If value Is Nothing Then
                    If _description IsNot Nothing Then haschanged = True
                ElseIf Not value.Equals(_description) Then
                    haschanged = True
                End If

                If haschanged Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property
        Private _description As String


        '''<summary>
        ''' VARCHAR(255)
        '''</summary>
        <DataMemberAttribute()> _
        Public Overridable Property memo() As String
            Get
                Return _memo
            End Get
            Set(value As String)
                Dim haschanged As Boolean = False
                ' Same truncate-then-compare rules as transactionid.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
                value = CStr(PropertyModify("memo", value))
                If value Is Nothing Then
                    If _memo IsNot Nothing Then haschanged = True
                ElseIf Not value.Equals(_memo) Then
                    haschanged = True
                End If

                If haschanged Then
                    _memo = value
                    PropertyHasChanged("memo")
                End If
            End Set
        End Property
        Private _memo As String


        '''<summary>
        ''' VARCHAR(255)
        '''</summary>
        <DataMemberAttribute()> _
        Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(value As String)
                Dim haschanged As Boolean = False
                ' Same truncate-then-compare rules as transactionid.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
                value = CStr(PropertyModify("nota", value))
                If value Is Nothing Then
                    If _nota IsNot Nothing Then haschanged = True
                ElseIf Not value.Equals(_nota) Then
                    haschanged = True
                End If

                If haschanged Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property
        Private _nota As String


#End Region

#Region " Internal Methods - To / From Database Dictionary / Reader "

        ''' <summary>
        ''' Builds the field-name-to-type map used when sanitizing incoming dictionaries. A new map
        ''' is created on each call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(9)
            dict("banktransno") = GetType(Integer)
            dict("bankno") = GetType(Nullable(Of Integer))
            ' "Bank" is listed with the key's type, so a dictionary entry under the navigation
            ' name is typed like bankno.
            dict("Bank") = GetType(Nullable(Of Integer))
            dict("datum") = GetType(Nullable(Of Date))
            dict("transactionid") = GetType(String)
            dict("transactionhash") = GetType(String)
            dict("amount") = GetType(Decimal)
            dict("description") = GetType(String)
            dict("memo") = GetType(String)
            dict("nota") = GetType(String)
            Return dict
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Hands this type map and the caller's dictionary to SanitizeDictionary and returns
            ' its result.
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Sanitizing is opt-in; without it the values are cast as they are, and a value of the
            ' wrong type makes CType throw.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing

            ' Keys missing from the dictionary leave their fields untouched, so a partial
            ' dictionary updates only the columns it contains.
            If dict.TryGetValue("banktransno", val) Then
                If val Is DBNull.Value Then
                    ' DBNull on a non-nullable field becomes the type default, so banktransno and
                    ' amount read as 0.
                    _banktransno = Nothing
                Else
                    _banktransno = CType(val, Integer)
                End If
            End If
            ' Written straight to the field: no 0-to-Nothing rule, no existence check, no change
            ' notification, and the cached _Bank is kept.
            If dict.TryGetValue("bankno", val) Then
                If val Is DBNull.Value Then
                    _bankno = Nothing
                Else
                    _bankno = CType(val, Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("datum", val) Then
                If val Is DBNull.Value Then
                    _datum = Nothing
                Else
                    _datum = CType(val, Nullable(Of Date))
                End If
            End If
            If dict.TryGetValue("transactionid", val) Then
                If val Is DBNull.Value Then
                    _transactionid = Nothing
                Else
                    _transactionid = CType(val, String)
                End If
            End If
            If dict.TryGetValue("transactionhash", val) Then
                If val Is DBNull.Value Then
                    _transactionhash = Nothing
                Else
                    _transactionhash = CType(val, String)
                End If
            End If
            If dict.TryGetValue("amount", val) Then
                If val Is DBNull.Value Then
                    _amount = Nothing
                Else
                    _amount = CType(val, Decimal)
                End If
            End If
            If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CType(val, String)
                End If
            End If
            If dict.TryGetValue("memo", val) Then
                If val Is DBNull.Value Then
                    _memo = Nothing
                Else
                    _memo = CType(val, String)
                End If
            End If
            If dict.TryGetValue("nota", val) Then
                If val Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = CType(val, String)
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Exports the raw backing fields under their column names. The cached Bank object is
            ' not included.
            Dim dict As New Dictionary(Of String, Object)(9)

            dict("banktransno") = _banktransno
            ' A boxed Nullable without a value becomes Nothing in the dictionary, not DBNull.
            dict("bankno") = _bankno
            dict("datum") = _datum
            dict("transactionid") = _transactionid
            dict("transactionhash") = _transactionhash
            dict("amount") = _amount
            dict("description") = _description
            dict("memo") = _memo
            dict("nota") = _nota
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals. Columns absent from it are skipped, so a
        ''' narrower SELECT fills only the fields it returns.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0


            If colidx.TryGetValue("banktransno", idx) Then
                If reader.IsDBNull(idx) Then
                    _banktransno = Nothing
                Else
                    _banktransno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("bankno", idx) Then
                If reader.IsDBNull(idx) Then
                    _bankno = Nothing
                Else
                    _bankno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("datum", idx) Then
                If reader.IsDBNull(idx) Then
                    _datum = Nothing
                Else
                    ' The reader's DateTime, time part included, is stored as read.
                    Dim dateVal = reader.GetDateTime(idx)
                    _datum = CDate(dateVal)
                End If
            End If

            If colidx.TryGetValue("transactionid", idx) Then
                If reader.IsDBNull(idx) Then
                    _transactionid = Nothing
                Else
                    _transactionid = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("transactionhash", idx) Then
                If reader.IsDBNull(idx) Then
                    _transactionhash = Nothing
                Else
                    _transactionhash = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("amount", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount = Nothing
                Else
                    ' Only the upper bound is applied when reading; a value below the minimum is
                    ' stored unchanged.
                    _amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("memo", idx) Then
                If reader.IsDBNull(idx) Then
                    _memo = Nothing
                Else
                    _memo = reader.GetString(idx)
                End If
            End If

            ' As with the other fields, setters are bypassed here, so nothing is marked as changed
            ' after a read.
            If colidx.TryGetValue("nota", idx) Then
                If reader.IsDBNull(idx) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(idx)
                End If
            End If

        End Sub


#End Region

    End Class

End Namespace
