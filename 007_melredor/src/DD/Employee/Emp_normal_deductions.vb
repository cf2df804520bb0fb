' Maps one row of the EMP_NORMAL_DEDUCTIONS table to an object: a deduction with an optional
' employee, tax income code and GL account reference, a description and a decimal amount. Setters
' pass each new value through PropertyModify, skip values equal to what is stored, and report real
' changes through PropertyHasChanged. The foreign-key setters can check through the _ddx data
' context that the referenced row exists. Each reference keeps a nullable key plus a lazily loaded
' object: changing the key drops the object, and the load methods fetch it again from _ddx. The
' data conversion region fills fields straight from a dictionary or an IDataReader and writes them
' back out, bypassing the setter rules and notifications.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.Employee

    ''' <summary>
    ''' Members tagged DataMember (the key, the three foreign keys, description and amount) are
    ''' serialized by data contract. The loaded reference objects are excluded from that and also
    ''' hidden from Json.NET.
    ''' </summary>
    <Serializable()> _
    <DataContract()> _
    Public Class Emp_Normal_Deductions
        Inherits DDbase


#Region "Private Members"
        ''' <summary>
        ''' Zero when unset, and also when the column comes back null, since Integer has no null.
        ''' </summary>
        Private _pkno As Integer
        Private _employeeno As Nullable(Of Integer)
        ''' <summary>
        ''' Cache for the loaded employee. Nothing means not loaded yet, unloaded, or invalidated by
        ''' a key change; it does not mean no employee is referenced.
        ''' </summary>
        Private _Employee As Global.melredor.Employee.Employees = Nothing
        Private _taxcodeno As Nullable(Of Integer)
        Private _Taxcode As Global.melredor.Employee.Emp_Taxincomecodes = Nothing
        Private _glaccno As Nullable(Of Integer)
        Private _Glacc As Global.melredor.GL.Glaccount = Nothing
        Private _description As String
        ''' <summary>
        ''' The amount setter keeps this within the precision 12, scale 2 bounds, except while _ddx
        ''' is loading.
        ''' </summary>
        Private _amount As Decimal
#End Region


#Region "Meta Data"


        ''' <summary>
        ''' Table this class maps to, exposed through the DDbase override.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
            Get
                Return "EMP_NORMAL_DEDUCTIONS"
            End Get
        End Property

        '***************************************************************
        '* Details of the primary key. If no primary key, just leave
        '* as default 
        '***************************************************************
        <IgnoreDataMember()> Public Overrides Property __primarykey As Object
            Get
                Return pkno
            End Get
            Set(value As Object)
                ' Forwards to the pkno setter, so PropertyModify and the change notification
                ' apply. CInt throws when the value cannot be converted.
                pkno = CInt(value)
            End Set
        End Property
        <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
            Get
                ' Must match the key written by _ToDictionary and the column looked up in
                ' _FromSQLReader.
                Return "pkno"
            End Get
        End Property
        Public ReadOnly Property pkno_NiceID As String
            Get
                Return pkno.ToString
            End Get
        End Property


#End Region


        <DataMember()> Public Overridable Property pkno() As Integer
            Get
                Return _pkno
            End Get
            Set(value As Integer)
                Dim _doupd As Boolean = False

                ' PropertyModify runs before the comparison, so a value it rewrites is the one
                ' compared and stored. No existence or range check applies to the key.
                value = PropertyModify("pkno", value)
                If _pkno <> value Then
                    _doupd = True
                End If
                If _doupd Then
                    _pkno = value
                    PropertyHasChanged("pkno")
                End If
            End Set
        End Property

        <DataMember()> Public Overridable Property employeeno() As Nullable(Of Integer)
            Get
                Return _employeeno
            End Get
            Set(value As Nullable(Of Integer))
                Dim _doupd As Boolean = False

                ' Zero counts as no reference: 0 becomes Nothing. For a Nothing input, Nothing = 0
                ' yields Nothing, which If treats as false, so Nothing passes through unchanged.
                If value = 0 Then value = Nothing
                value = PropertyModify("employeeno", value)
                ' Nothing over a set key, or any differing value, marks an update. Assigning the
                ' same id again, e.g. 42 over 42, raises no notification and keeps the cached
                ' employee.
                If Not value.HasValue Then
                    If _employeeno.HasValue Then _doupd = True
                ElseIf Not value.Equals(_employeeno) Then
                    _doupd = True
                End If
                If _doupd Then

                    'Do foreign exists
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' Reached only with a data context and a non-null id, while the context is
                        ' not loading and __checkForeignExists is on. A failed check throws before
                        ' anything is stored, so the old key and cache survive.
                        If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                            Throw New DatabaseNotFoundException($"EMPLOYEES #{value} Does Not Exist In Database [Emp_Normal_Deductions]")
                        End If
                    End If

                    ' Clearing the cache first makes the next Employee access or loadEmployee call
                    ' fetch the row for the new id.
                    _Employee = Nothing
                    _employeeno = value
                    PropertyHasChanged("employeeno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Returns Nothing when no key is set. Otherwise it loads on first use if __AutoLoad is on,
        ''' and throws if it is off. With __AutoLoad on but no _ddx, loadEmployee exits quietly, so
        ''' this returns Nothing even though a key is set.
        ''' </summary>
        <JsonIgnore(), IgnoreDataMember(), Browsable(True)> Public Overridable ReadOnly Property Employee() As Global.melredor.Employee.Employees
            Get
                If Not _employeeno.HasValue Then Return Nothing
                If _Employee Is Nothing Then
                    If __AutoLoad Then
                        loadEmployee()
                    Else
                        Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                    End If
                End If
                Return _Employee
            End Get
        End Property
        Public ReadOnly Property employeeno_NiceID As String
            Get
                ' Gives Nothing rather than an empty string when no employee is referenced.
                If Not employeeno.HasValue Then Return Nothing
                Return employeeno.Value.ToString
            End Get
        End Property
        ''' <summary>
        ''' Reports whether an object is cached, not whether a key is set.
        ''' </summary>
        Public Function isloadedEmployee() As Boolean
            If _Employee Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadEmployee()
            _Employee = Nothing
        End Sub
        ''' <summary>
        ''' reload forces a fetch. cached selects _dbx.LoadCached instead of _dbx.Load.
        ''' </summary>
        Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim _dbx = _ddx
            If _dbx Is Nothing Then
                ' Under __AutoLoad a missing context is not an error, and the cache is left as it
                ' was.
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadEmployee")
            End If
            If Not _employeeno.HasValue Then
                _Employee = Nothing
            Else
                ' Fetches when nothing is loaded, when reload is requested, or when the loaded
                ' object's key differs from _employeeno. The last case arises after
                ' _FromDictionary or _FromSQLReader overwrite the key without clearing _Employee.
                If _Employee Is Nothing OrElse reload OrElse (_Employee IsNot Nothing AndAlso (_Employee.__primarykey <> _employeeno)) Then
                    If cached Then
                        _Employee = _dbx.LoadCached(Of Global.melredor.Employee.Employees)(_employeeno)
                    Else
                        _Employee = _dbx.Load(Of Global.melredor.Employee.Employees)(_employeeno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Caches the given object and copies its __primarykey into the key, skipping
        ''' PropertyModify and the existence check. Notification is decided by the key: with 7
        ''' stored, another object keyed 7 replaces the cache silently, while one keyed 9 stores 9
        ''' and notifies. Passing Nothing clears the key; it notifies if nothing was loaded or a
        ''' different object was.
        ''' </summary>
        Public Sub setEmployee(ob As Global.melredor.Employee.Employees)
            Dim _doupd As Boolean
            If isloadedEmployee() Then
                If Employee IsNot ob Then _doupd = True Else _doupd = False
            Else
                _doupd = True
            End If
            _Employee = ob
            If ob Is Nothing Then
                _employeeno = Nothing
            Else
                If _employeeno.HasValue AndAlso (_employeeno = ob.__primarykey) Then
                    _doupd = False
                Else
                    _employeeno = ob.__primarykey
                    _doupd = True
                End If
            End If
            If _doupd Then
                PropertyHasChanged("employeeno")
            End If
        End Sub

        ''' <summary>
        ''' Follows the employeeno rules against EMP_TAXINCOMECODES: 0 maps to Nothing, unchanged
        ''' ids are ignored, and a new id drops the cached Taxcode.
        ''' </summary>
        <DataMember()> Public Overridable Property taxcodeno() As Nullable(Of Integer)
            Get
                Return _taxcodeno
            End Get
            Set(value As Nullable(Of Integer))
                Dim _doupd As Boolean = False

                If value = 0 Then value = Nothing
                value = PropertyModify("taxcodeno", value)
                If Not value.HasValue Then
                    If _taxcodeno.HasValue Then _doupd = True
                ElseIf Not value.Equals(_taxcodeno) Then
                    _doupd = True
                End If
                If _doupd Then

                    'Do foreign exists
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Employee.Emp_Taxincomecodes)(value) Then
                            Throw New DatabaseNotFoundException($"EMP_TAXINCOMECODES #{value} Does Not Exist In Database [Emp_Normal_Deductions]")
                        End If
                    End If

                    _Taxcode = Nothing
                    _taxcodeno = value
                    PropertyHasChanged("taxcodeno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' When a tax code key is set, nothing is cached and __AutoLoad is off, this throws, so
        ''' callers in that mode must call loadTaxcode first.
        ''' </summary>
        <IgnoreDataMember(), JsonIgnore(), Browsable(True)> Public Overridable ReadOnly Property Taxcode() As Global.melredor.Employee.Emp_Taxincomecodes
            Get
                If Not _taxcodeno.HasValue Then Return Nothing
                If _Taxcode Is Nothing Then
                    If __AutoLoad Then
                        loadTaxcode()
                    Else
                        Throw New Exception("Attempted to access Taxcode before calling loadTaxcode [EMP_TAXINCOMECODES]")
                    End If
                End If
                Return _Taxcode
            End Get
        End Property
        Public ReadOnly Property taxcodeno_NiceID As String
            Get
                If Not taxcodeno.HasValue Then Return Nothing
                Return taxcodeno.Value.ToString
            End Get
        End Property
        Public Function isloadedTaxcode() As Boolean
            If _Taxcode Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadTaxcode()
            _Taxcode = Nothing
        End Sub
        Public Sub loadTaxcode(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim _dbx = _ddx
            If _dbx Is Nothing Then
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadTaxcode")
            End If
            If Not _taxcodeno.HasValue Then
                _Taxcode = Nothing
            Else
                ' Refetches on an explicit reload or when the cached tax code's key no longer
                ' matches _taxcodeno.
                If _Taxcode Is Nothing OrElse reload OrElse (_Taxcode IsNot Nothing AndAlso (_Taxcode.__primarykey <> _taxcodeno)) Then
                    If cached Then
                        _Taxcode = _dbx.LoadCached(Of Global.melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
                    Else
                        _Taxcode = _dbx.Load(Of Global.melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Uses the same key-based notification as setEmployee, raising taxcodeno.
        ''' </summary>
        Public Sub setTaxcode(ob As Global.melredor.Employee.Emp_Taxincomecodes)
            Dim _doupd As Boolean
            If isloadedTaxcode() Then
                If Taxcode IsNot ob Then _doupd = True Else _doupd = False
            Else
                _doupd = True
            End If
            _Taxcode = ob
            If ob Is Nothing Then
                _taxcodeno = Nothing
            Else
                If _taxcodeno.HasValue AndAlso (_taxcodeno = ob.__primarykey) Then
                    _doupd = False
                Else
                    _taxcodeno = ob.__primarykey
                    _doupd = True
                End If
            End If
            If _doupd Then
                PropertyHasChanged("taxcodeno")
            End If
        End Sub

        ''' <summary>
        ''' Same rules again for the GL account reference, with the existence check made against
        ''' GLACCOUNT.
        ''' </summary>
        <DataMember()> Public Overridable Property glaccno() As Nullable(Of Integer)
            Get
                Return _glaccno
            End Get
            Set(value As Nullable(Of Integer))
                Dim _doupd As Boolean = False

                If value = 0 Then value = Nothing
                value = PropertyModify("glaccno", value)
                If Not value.HasValue Then
                    If _glaccno.HasValue Then _doupd = True
                ElseIf Not value.Equals(_glaccno) Then
                    _doupd = True
                End If
                If _doupd Then

                    'Do foreign exists
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
                            Throw New DatabaseNotFoundException($"GLACCOUNT #{value} Does Not Exist In Database [Emp_Normal_Deductions]")
                        End If
                    End If

                    _Glacc = Nothing
                    _glaccno = value
                    PropertyHasChanged("glaccno")
                End If
            End Set
        End Property
        <IgnoreDataMember(), JsonIgnore(), Browsable(True)> Public Overridable ReadOnly Property Glacc() As Global.melredor.GL.Glaccount
            Get
                If Not _glaccno.HasValue Then Return Nothing
                If _Glacc Is Nothing Then
                    If __AutoLoad Then
                        loadGlacc()
                    Else
                        Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
                    End If
                End If
                Return _Glacc
            End Get
        End Property
        Public ReadOnly Property glaccno_NiceID As String
            Get
                If Not glaccno.HasValue Then Return Nothing
                Return glaccno.Value.ToString
            End Get
        End Property
        Public Function isloadedGlacc() As Boolean
            If _Glacc Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadGlacc()
            _Glacc = Nothing
        End Sub
        Public Sub loadGlacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim _dbx = _ddx
            If _dbx Is Nothing Then
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadGlacc")
            End If
            If Not _glaccno.HasValue Then
                _Glacc = Nothing
            Else
                ' A key mismatch triggers a refetch, the same as reload.
                If _Glacc Is Nothing OrElse reload OrElse (_Glacc IsNot Nothing AndAlso (_Glacc.__primarykey <> _glaccno)) Then
                    If cached Then
                        _Glacc = _dbx.LoadCached(Of Global.melredor.GL.Glaccount)(_glaccno)
                    Else
                        _Glacc = _dbx.Load(Of Global.melredor.GL.Glaccount)(_glaccno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Notifies glaccno only when the key changes or, for Nothing, by the loaded-object test.
        ''' </summary>
        Public Sub setGlacc(ob As Global.melredor.GL.Glaccount)
            Dim _doupd As Boolean
            If isloadedGlacc() Then
                If Glacc IsNot ob Then _doupd = True Else _doupd = False
            Else
                _doupd = True
            End If
            _Glacc = ob
            If ob Is Nothing Then
                _glaccno = Nothing
            Else
                If _glaccno.HasValue AndAlso (_glaccno = ob.__primarykey) Then
                    _doupd = False
                Else
                    _glaccno = ob.__primarykey
                    _doupd = True
                End If
            End If
            If _doupd Then
                PropertyHasChanged("glaccno")
            End If
        End Sub

        <DataMember()> Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(value As String)
                Dim _doupd As Boolean = False

                ' Text longer than 255 characters is cut to its first 255. The cut forces _doupd,
                ' so it notifies even when the shortened text equals what is stored.
                If (Not value Is Nothing) AndAlso (value.Length > 255) Then
                    value = value.Substring(0, 255)
                    _doupd = True
                End If
                value = PropertyModify("description", value)

                If value Is Nothing Then
                    If _description IsNot Nothing Then _doupd = True
                ElseIf Not value.Equals(_description) Then
                    _doupd = True
                End If
                If _doupd Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        <DataMember()> Public Overridable Property amount() As Decimal
            Get
                Return _amount
            End Get
            Set(value As Decimal)
                Dim _doupd As Boolean = False

                ' Out-of-range amounts are clamped to the precision 12, scale 2 bounds unless _ddx
                ' is loading, in which case the incoming value is kept. Without a context the
                ' clamp always applies. This setter does not round extra decimal places itself.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("amount", value)

                If _amount <> value Then
                    _doupd = True
                End If
                If _doupd Then
                    _amount = value
                    PropertyHasChanged("amount")
                End If
            End Set
        End Property


#Region "Data Conversion"

        '***************************************************************
        '* The two functions below must be updated to include all columns
        '* which map the values stored in the dictionary to properties
        '* in this class
        '***************************************************************
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Maps column names to .NET types for SanitizeDictionary. Employee, Taxcode and Glacc
            ' are listed with the same nullable integer type as their key columns, though
            ' _FromDictionary reads only the key columns.
            Dim dict As New Dictionary(Of String, Type)(6)
            dict("pkno") = GetType(Integer)
            dict("employeeno") = GetType(Nullable(Of Integer))
            dict("Employee") = GetType(Nullable(Of Integer))
            dict("taxcodeno") = GetType(Nullable(Of Integer))
            dict("Taxcode") = GetType(Nullable(Of Integer))
            dict("glaccno") = GetType(Nullable(Of Integer))
            dict("Glacc") = GetType(Nullable(Of Integer))
            dict("description") = GetType(String)
            dict("amount") = GetType(Decimal)
            Return dict
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Hands the field map and the incoming dictionary to the shared SanitizeDictionary
            ' helper.
            Return SanitizeDictionary(_Fields, dict)
        End Function

        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Writes fields directly, with no PropertyModify, clamping, truncation, existence
            ' checks or notifications, and leaves the cached reference objects in place. A key
            ' missing from dict leaves its field unchanged.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim _oDATA As Object = Nothing
            If dict.TryGetValue("pkno", _oDATA) Then
                If _oDATA Is DBNull.Value Then
                    ' DBNull on a non-nullable column gives the type default: 0 here, and 0D for
                    ' amount below.
                    _pkno = New Integer
                Else
                    _pkno = CInt(_oDATA)
                End If
            End If
            If dict.TryGetValue("employeeno", _oDATA) Then
                If _oDATA Is DBNull.Value Then
                    _employeeno = Nothing
                Else
                    ' Converted late-bound from Object, so a value that cannot become an Integer
                    ' throws.
                    _employeeno = _oDATA
                End If
            End If
            If dict.TryGetValue("taxcodeno", _oDATA) Then
                If _oDATA Is DBNull.Value Then
                    _taxcodeno = Nothing
                Else
                    _taxcodeno = _oDATA
                End If
            End If
            If dict.TryGetValue("glaccno", _oDATA) Then
                If _oDATA Is DBNull.Value Then
                    _glaccno = Nothing
                Else
                    _glaccno = _oDATA
                End If
            End If
            If dict.TryGetValue("description", _oDATA) Then
                If _oDATA Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CStr(_oDATA)
                End If
            End If
            If dict.TryGetValue("amount", _oDATA) Then
                If _oDATA Is DBNull.Value Then
                    _amount = New Decimal
                Else
                    _amount = CDec(_oDATA)
                End If
            End If

        End Sub
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Exports only the six stored columns as raw field values, so nothing is lazily
            ' loaded. Null keys and a null description go out as Nothing, not DBNull.
            Dim dict As New Dictionary(Of String, Object)(6)

            dict("pkno") = _pkno
            dict("employeeno") = _employeeno
            dict("taxcodeno") = _taxcodeno
            dict("glaccno") = _glaccno
            dict("description") = _description
            dict("amount") = _amount
            Return dict
        End Function

        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            ' colidx maps column names to reader ordinals. Columns absent from it are skipped and
            ' their fields keep their values, so a partial SELECT fills only what it returned.
            If colidx.TryGetValue("pkno", i) Then
                If reader.IsDBNull(i) Then
                    _pkno = New Integer
                Else
                    ' GetInt32 expects a 32-bit integer column and throws on other types rather
                    ' than converting.
                    _pkno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("employeeno", i) Then
                If reader.IsDBNull(i) Then
                    _employeeno = Nothing
                Else
                    _employeeno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("taxcodeno", i) Then
                If reader.IsDBNull(i) Then
                    _taxcodeno = Nothing
                Else
                    _taxcodeno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("glaccno", i) Then
                If reader.IsDBNull(i) Then
                    _glaccno = Nothing
                Else
                    _glaccno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("description", i) Then
                If reader.IsDBNull(i) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("amount", i) Then
                If reader.IsDBNull(i) Then
                    _amount = New Decimal
                Else
                    ' Only the upper bound is applied on read: a stored value above the 12,2
                    ' maximum comes back as that maximum, while a value below the minimum is kept
                    ' as read.
                    _amount =
                              Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
