' Holds one row of the EMP_GARNISHEEPAYMENTS table as a DDbase record keyed on garnisheeno. Each
' public setter shapes the incoming value (strings cut to a column length, decimals clamped unless
' the _ddx context is loading), passes it through PropertyModify, and only when the result differs
' from the stored field does it store it and call PropertyHasChanged. Bulk loading goes through
' _FromDictionary or _FromSQLReader, which write the private fields directly and so skip every
' setter rule and notification. _ToDictionary exports the same fields under the keys listed in
' _Fields.
Namespace DD.Employee

    ''' <summary>
    ''' Only members marked DataMember take part in data contract serialization, so the __ metadata
    ''' members below and garnisheeno_NiceID stay out of it.
    ''' </summary>
    <System.Serializable>
    <System.Runtime.Serialization.DataContractAttribute()>
    Public Class Emp_Garnisheepayments
        Inherits DDbase
        ''' <summary>
        ''' Fixed name string handed to DDbase through the overridden __table.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                Return "EMP_GARNISHEEPAYMENTS"
            End Get
        End Property
        ''' <summary>
        ''' Exposes the key as Object for the base class. The setter converts with CInt and assigns
        ''' through the garnisheeno property, so PropertyModify and PropertyHasChanged still run. A
        ''' boxed Long 12 or the string "12" becomes 12, while a non-numeric string throws
        ''' InvalidCastException.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return garnisheeno
            End Get
            Set(value As Object)
                garnisheeno = CInt(value)
            End Set
        End Property
        ''' <summary>
        ''' Must match the "garnisheeno" key used in _Fields, _FromDictionary, _ToDictionary and the
        ''' column map read by _FromSQLReader.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "garnisheeno"
            End Get
        End Property
        ''' <summary>
        ''' Plain decimal text of the key, for example 42 gives "42". It has no DataMember
        ''' attribute, so it is not serialized.
        ''' </summary>
        Public ReadOnly Property garnisheeno_NiceID() As String
            Get
                Return garnisheeno.ToString
            End Get
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property garnisheeno() As Integer
            Get
                Return _garnisheeno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = CType(PropertyModify("garnisheeno", value), Integer)
                If Me._garnisheeno <> value Then
                    changed = True
                End If
                If changed Then
                    _garnisheeno = value
                    PropertyHasChanged("garnisheeno")
                End If
            End Set
        End Property

        Private _garnisheeno As Integer

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property acbref() As String
            Get
                Return _acbref
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 150 Then
                        value = value.Substring(0, 150)
                        changed = True
                    End If
                End If
                ' The result of PropertyModify replaces the input. Because changed may already be
                ' True from the cut, a replacement equal to the stored value can still be stored
                ' and notified.
                value = CType(PropertyModify("acbref", value), String)
                ' A Nothing value counts as a change only if text is stored. String.Equals is
                ' ordinal and case-sensitive, so "abc" replacing "ABC" notifies, while an empty
                ' string replacing Nothing also counts as a change.
                If value Is Nothing Then
                    If Me._acbref IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(Me._acbref) Then changed = True
                End If
                If changed Then
                    _acbref = value
                    PropertyHasChanged("acbref")
                End If
            End Set
        End Property

        Private _acbref As String

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property amount() As Decimal
            Get
                Return _amount
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(11, 2) Then
                    ' Clamping happens only when _ddx is Nothing or its _loading flag is False;
                    ' while _ddx._loading is True an out-of-range value passes through. OrElse
                    ' short-circuits, so _ddx._loading is never read when _ddx is Nothing.
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(11, 2)
                    End If
                End If
                value = CType(PropertyModify("amount", value), Decimal)
                ' Decimal inequality is numeric, so 1.0 replacing 1.00 is no change and raises no
                ' notification.
                If Me._amount <> value Then
                    changed = True
                End If
                If changed Then
                    _amount = value
                    PropertyHasChanged("amount")
                End If
            End Set
        End Property

        Private _amount As Decimal

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property balance() As Decimal
            Get
                Return _balance
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = Main.MinValuePrecisionScale(11, 2)
                    End If
                End If
                value = CType(PropertyModify("balance", value), Decimal)
                If Me._balance <> value Then
                    changed = True
                End If
                If changed Then
                    _balance = value
                    PropertyHasChanged("balance")
                End If
            End Set
        End Property

        Private _balance As Decimal

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property balancedate() As Date?
            Get
                Return _balancedate
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                value = CType(PropertyModify("balancedate", value), Nullable(Of Date))
                If Not value.HasValue Then
                    If _balancedate.HasValue Then changed = True
                Else
                    If Not value.Equals(Me._balancedate) Then changed = True
                End If
                If changed Then
                    _balancedate = value
                    PropertyHasChanged("balancedate")
                End If
            End Set
        End Property

        Private _balancedate As Date?

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property branchno() As Integer
            Get
                Return _branchno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = CType(PropertyModify("branchno", value), Integer)
                If Me._branchno <> value Then
                    changed = True
                End If
                If changed Then
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property

        Private _branchno As Integer

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property companyname() As String
            Get
                Return _companyname
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = CType(PropertyModify("companyname", value), String)
                If value Is Nothing Then
                    If Me._companyname IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(Me._companyname) Then changed = True
                End If
                If changed Then
                    _companyname = value
                    PropertyHasChanged("companyname")
                End If
            End Set
        End Property

        Private _companyname As String

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property courtref() As String
            Get
                Return _courtref
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 80 Then
                        value = value.Substring(0, 80)
                        changed = True
                    End If
                End If
                value = CType(PropertyModify("courtref", value), String)
                If value Is Nothing Then
                    If Me._courtref IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(Me._courtref) Then changed = True
                End If
                If changed Then
                    _courtref = value
                    PropertyHasChanged("courtref")
                End If
            End Set
        End Property

        Private _courtref As String

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property editdate() As Date?
            Get
                Return _editdate
            End Get
            Set(ByVal value As Date?)
                ' Same nullable date pattern as balancedate.
                Dim changed As Boolean = False
                value = CType(PropertyModify("editdate", value), Nullable(Of Date))
                If Not value.HasValue Then
                    If _editdate.HasValue Then changed = True
                Else
                    If Not value.Equals(Me._editdate) Then changed = True
                End If
                If changed Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property

        Private _editdate As Date?

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property empno() As Integer
            Get
                Return _empno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = CType(PropertyModify("empno", value), Integer)
                If Me._empno <> value Then
                    changed = True
                End If
                If changed Then
                    _empno = value
                    PropertyHasChanged("empno")
                End If
            End Set
        End Property

        Private _empno As Integer

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property enddate() As Date?
            Get
                Return _enddate
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                value = CType(PropertyModify("enddate", value), Nullable(Of Date))
                If Not value.HasValue Then
                    If _enddate.HasValue Then changed = True
                Else
                    If Not value.Equals(Me._enddate) Then changed = True
                End If
                If changed Then
                    _enddate = value
                    PropertyHasChanged("enddate")
                End If
            End Set
        End Property

        Private _enddate As Date?

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = CType(PropertyModify("nota", value), String)
                If value Is Nothing Then
                    If Me._nota IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(Me._nota) Then changed = True
                End If
                If changed Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property

        Private _nota As String

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property serverno() As Integer
            Get
                Return _serverno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = CType(PropertyModify("serverno", value), Integer)
                If Me._serverno <> value Then
                    changed = True
                End If
                If changed Then
                    _serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property

        Private _serverno As Integer

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property useredit() As Integer
            Get
                Return _useredit
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = CType(PropertyModify("useredit", value), Integer)
                If Me._useredit <> value Then
                    changed = True
                End If
                If changed Then
                    _useredit = value
                    PropertyHasChanged("useredit")
                End If
            End Set
        End Property

        Private _useredit As Integer

        ''' <summary>
        ''' Maps each of the 14 field names to its CLR type, with nullable dates as Nullable(Of
        ''' Date). A new map is built on every call. Dictionary.Add throws on a duplicate key, so a
        ''' new field needs one entry here and matching entries in _FromDictionary, _ToDictionary
        ''' and _FromSQLReader.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(14)

            dict.Add("garnisheeno", GetType(Integer))
            dict.Add("acbref", GetType(String))
            dict.Add("amount", GetType(Decimal))
            dict.Add("balance", GetType(Decimal))
            dict.Add("balancedate", GetType(System.Nullable(Of Date)))
            dict.Add("branchno", GetType(Integer))
            dict.Add("companyname", GetType(String))
            dict.Add("courtref", GetType(String))
            dict.Add("editdate", GetType(System.Nullable(Of Date)))
            dict.Add("empno", GetType(Integer))
            dict.Add("enddate", GetType(System.Nullable(Of Date)))
            dict.Add("nota", GetType(String))
            dict.Add("serverno", GetType(Integer))
            dict.Add("useredit", GetType(Integer))

            Return dict
        End Function

        ''' <summary>
        ''' Hands the caller's dictionary and this class's name-to-type map to the shared
        ''' SanitizeDictionary and returns its result.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Dim fields As Dictionary(Of String, Type) = _Fields()
            Return SanitizeDictionary(fields, dict)
        End Function

        ''' <summary>
        ''' Fills the private fields from name/value pairs. A missing key leaves its field as it
        ''' was, and DBNull resets it to 0, 0D or Nothing. Because setters are skipped, there is no
        ''' truncation, clamping, PropertyModify or PropertyHasChanged here. A 200-character acbref
        ''' or an out-of-range amount is stored unchanged.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' With sanitize True, the dictionary is replaced by the result of _SanitizeDictionary
            ' before any lookup.
            If sanitize = True Then dict = _SanitizeDictionary(dict)

            ' One holder is reused for every lookup; each TryGetValue overwrites it.
            Dim objvalue As Object = Nothing
            ' Lookups use the passed dictionary's own comparer. With a default Dictionary the keys
            ' are case-sensitive, so "GarnisheeNo" would not match.
            If dict.TryGetValue("garnisheeno", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._garnisheeno = 0
                Else
                    ' CType from Object follows VB conversion rules: a boxed Long 7 becomes 7, a
                    ' plain Nothing becomes 0, and a string such as "abc" throws
                    ' InvalidCastException.
                    Me._garnisheeno = CType(objvalue, System.Int32)
                End If
            End If
            If dict.TryGetValue("acbref", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._acbref = Nothing
                Else
                    ' A plain Nothing value, not DBNull, also leaves the string as Nothing.
                    Me._acbref = CType(objvalue, System.String)
                End If
            End If
            If dict.TryGetValue("amount", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._amount = 0D
                Else
                    ' A boxed Double or Integer converts to Decimal here. The value is not
                    ' clamped, unlike in the amount setter.
                    Me._amount = CType(objvalue, System.Decimal)
                End If
            End If
            If dict.TryGetValue("balance", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._balance = 0D
                Else
                    Me._balance = CType(objvalue, System.Decimal)
                End If
            End If
            If dict.TryGetValue("balancedate", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._balancedate = Nothing
                Else
                    ' A plain Nothing value gives an empty Nullable, the same result as DBNull.
                    Me._balancedate = CType(objvalue, System.Nullable(Of Date))
                End If
            End If
            If dict.TryGetValue("branchno", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._branchno = 0
                Else
                    Me._branchno = CType(objvalue, System.Int32)
                End If
            End If
            If dict.TryGetValue("companyname", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._companyname = Nothing
                Else
                    Me._companyname = CType(objvalue, System.String)
                End If
            End If
            If dict.TryGetValue("courtref", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._courtref = Nothing
                Else
                    Me._courtref = CType(objvalue, System.String)
                End If
            End If
            If dict.TryGetValue("editdate", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._editdate = Nothing
                Else
                    Me._editdate = CType(objvalue, System.Nullable(Of Date))
                End If
            End If
            If dict.TryGetValue("empno", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._empno = 0
                Else
                    Me._empno = CType(objvalue, System.Int32)
                End If
            End If
            If dict.TryGetValue("enddate", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._enddate = Nothing
                Else
                    Me._enddate = CType(objvalue, System.Nullable(Of Date))
                End If
            End If
            If dict.TryGetValue("nota", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._nota = Nothing
                Else
                    Me._nota = CType(objvalue, System.String)
                End If
            End If
            If dict.TryGetValue("serverno", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._serverno = 0
                Else
                    Me._serverno = CType(objvalue, System.Int32)
                End If
            End If
            If dict.TryGetValue("useredit", objvalue) Then
                If objvalue Is DBNull.Value Then
                    Me._useredit = 0
                Else
                    Me._useredit = CType(objvalue, System.Int32)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Exports the private fields under the same 14 keys as _Fields. Empty strings and dates
        ''' are stored as Nothing, not DBNull, which _FromDictionary's CType still turns back into
        ''' Nothing. Feeding this result to _FromDictionary restores every field.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(14)

            dict.Add("garnisheeno", _garnisheeno)
            dict.Add("acbref", _acbref)
            dict.Add("amount", _amount)
            dict.Add("balance", _balance)
            dict.Add("balancedate", _balancedate)
            dict.Add("branchno", _branchno)
            dict.Add("companyname", _companyname)
            dict.Add("courtref", _courtref)
            dict.Add("editdate", _editdate)
            dict.Add("empno", _empno)
            dict.Add("enddate", _enddate)
            dict.Add("nota", _nota)
            dict.Add("serverno", _serverno)
            dict.Add("useredit", _useredit)

            Return dict
        End Function

        ''' <summary>
        ''' Reads the current row of an open reader. colidx maps field names to column ordinals, and
        ''' any name missing from it leaves its field untouched. A NULL column resets the field to
        ''' 0, 0D or Nothing. Typed getters are used, so each column's stored type must suit
        ''' GetInt32, GetString, GetDecimal or GetDateTime. Setters and change notifications are
        ''' skipped, as in _FromDictionary.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim ordinal As Integer = 0
            ' Lookups use colidx's own comparer, so its keys must be spelled as shown here.
            If colidx.TryGetValue("garnisheeno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._garnisheeno = 0
                Else
                    Me._garnisheeno = reader.GetInt32(ordinal)
                End If
            End If
            If colidx.TryGetValue("acbref", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._acbref = Nothing
                Else
                    Me._acbref = reader.GetString(ordinal)
                End If
            End If
            If colidx.TryGetValue("amount", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._amount = 0D
                Else
                    ' Only the upper bound is applied. A stored value above the maximum is cut
                    ' down to it, while a value below the minimum is kept as read. _ddx._loading
                    ' is not consulted on this path.
                    Me._amount = Math.Min(reader.GetDecimal(ordinal), Main.MaxValuePrecisionScale(11, 2))
                End If
            End If
            If colidx.TryGetValue("balance", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._balance = 0D
                Else
                    ' Same one-sided upper cap as amount.
                    Me._balance = Math.Min(reader.GetDecimal(ordinal), Main.MaxValuePrecisionScale(11, 2))
                End If
            End If
            If colidx.TryGetValue("balancedate", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._balancedate = Nothing
                Else
                    ' GetDateTime returns a plain Date, which widens into the nullable field. Only
                    ' a NULL column gives Nothing.
                    Me._balancedate = reader.GetDateTime(ordinal)
                End If
            End If
            If colidx.TryGetValue("branchno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._branchno = 0
                Else
                    Me._branchno = reader.GetInt32(ordinal)
                End If
            End If
            If colidx.TryGetValue("companyname", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._companyname = Nothing
                Else
                    Me._companyname = reader.GetString(ordinal)
                End If
            End If
            If colidx.TryGetValue("courtref", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._courtref = Nothing
                Else
                    Me._courtref = reader.GetString(ordinal)
                End If
            End If
            If colidx.TryGetValue("editdate", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._editdate = Nothing
                Else
                    Me._editdate = reader.GetDateTime(ordinal)
                End If
            End If
            If colidx.TryGetValue("empno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._empno = 0
                Else
                    Me._empno = reader.GetInt32(ordinal)
                End If
            End If
            If colidx.TryGetValue("enddate", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._enddate = Nothing
                Else
                    Me._enddate = reader.GetDateTime(ordinal)
                End If
            End If
            If colidx.TryGetValue("nota", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._nota = Nothing
                Else
                    ' The text is stored as read, with no 255-character cut.
                    Me._nota = reader.GetString(ordinal)
                End If
            End If
            If colidx.TryGetValue("serverno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._serverno = 0
                Else
                    Me._serverno = reader.GetInt32(ordinal)
                End If
            End If
            If colidx.TryGetValue("useredit", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    Me._useredit = 0
                Else
                    ' Last of the 14 fields. Any new column needs its own block here, or it stays
                    ' at its previous value after a read.
                    Me._useredit = reader.GetInt32(ordinal)
                End If
            End If
        End Sub

    End Class

End Namespace
