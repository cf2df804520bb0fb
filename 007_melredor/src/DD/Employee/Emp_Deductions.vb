' Maps one row of the EMP_DEDUCTIONS table onto a DDbase-derived record with thirteen columns,
' exposed as data-contract properties. Values assigned through the public properties pass through
' the base PropertyModify hook. Some columns are also clamped or truncated, and PropertyHasChanged
' is raised only when the stored value really differs. Bulk loading works the other way:
' _FromDictionary and _FromSQLReader write the backing fields directly, so they skip the hook, the
' clamping and the change notification. _ToDictionary reads those same fields back out under the
' same column names, and _Fields supplies the name-to-type map that _SanitizeDictionary hands to
' the base SanitizeDictionary.
Namespace DD.Employee
<Serializable> _
<System.Runtime.Serialization.DataContract()> _
Public Class Emp_Deductions
   Inherits DDbase

   ''' <summary>
   ''' Overrides the base member that names the table, and is kept out of serialization like the
   ''' other double-underscore members.
   ''' </summary>
   <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides ReadOnly Property __table() As String
      Get
         Return "EMP_DEDUCTIONS"
      End Get
   End Property

   ''' <summary>
   ''' Reads and writes through the empdeductno property rather than the field, so assigning the key
   ''' goes through PropertyModify and change notification; CInt throws if the object cannot be
   ''' converted to Integer.
   ''' </summary>
   <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides Property __primarykey() As Object
      Get
         Return empdeductno
      End Get
      Set(ByVal value As Object)
         empdeductno = CInt(value)
      End Set
   End Property

   ''' <summary>
   ''' Column name of the key; it must stay in step with __primarykey, which uses empdeductno.
   ''' </summary>
   <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides ReadOnly Property __pkcolname() As String
      Get
         Return "empdeductno"
      End Get
   End Property

   ''' <summary>
   ''' Text form of the key, so key 42 gives "42"; it has no DataMember attribute, so the data
   ''' contract leaves it out.
   ''' </summary>
   Public ReadOnly Property empdeductno_NiceID() As String
      Get
         Return empdeductno.ToString
      End Get
   End Property
#Region " Properties and Methods"

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property empdeductno() As Integer
      Get
         Return _empdeductno
      End Get
      Set(ByVal Value As Integer)
         Dim changed As Boolean = False

         ' Each setter in this class has this shape: the incoming value is replaced by whatever
         ' PropertyModify returns, and only if that differs from the stored field is the field
         ' updated and PropertyHasChanged raised, so assigning the same value twice notifies once.
         Value = CInt(PropertyModify("empdeductno", Value))

         If _empdeductno <> Value Then
            changed = True
         End If
         If changed Then
            _empdeductno = Value
            PropertyHasChanged("empdeductno")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property branchno() As Integer
      Get
         Return _branchno
      End Get
      Set(ByVal Value As Integer)
         Dim changed As Boolean = False

         Value = CInt(PropertyModify("branchno", Value))

         If _branchno <> Value Then
            changed = True
         End If
         If changed Then
            _branchno = Value
            PropertyHasChanged("branchno")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property dateend() As Nullable(Of Date)
      Get
         Return _dateend
      End Get
      Set(ByVal Value As Nullable(Of Date))
         Dim changed As Boolean = False

         Value = CType(PropertyModify("dateend", Value), Nullable(Of Date))

         ' Nullable dates need two cases. Clearing counts as a change only if a date was stored.
         ' For a set value, Equals compares against the old value, so an old empty date compares
         ' unequal and marks a change.
         If Not Value.HasValue Then
            If _dateend.HasValue Then
               changed = True
            End If
         Else
            If Not Value.Equals(_dateend) Then
               changed = True
            End If
         End If
         If changed Then
            _dateend = Value
            PropertyHasChanged("dateend")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property datestart() As Nullable(Of Date)
      Get
         Return _datestart
      End Get
      Set(ByVal Value As Nullable(Of Date))
         Dim changed As Boolean = False

         Value = CType(PropertyModify("datestart", Value), Nullable(Of Date))

         If Not Value.HasValue Then
            If _datestart.HasValue Then
               changed = True
            End If
         Else
            If Not Value.Equals(_datestart) Then
               changed = True
            End If
         End If
         If changed Then
            _datestart = Value
            PropertyHasChanged("datestart")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property deductiondate() As Nullable(Of Date)
      Get
         Return _deductiondate
      End Get
      Set(ByVal Value As Nullable(Of Date))
         Dim changed As Boolean = False

         Value = CType(PropertyModify("deductiondate", Value), Nullable(Of Date))

         If Not Value.HasValue Then
            If _deductiondate.HasValue Then
               changed = True
            End If
         Else
            If Not Value.Equals(_deductiondate) Then
               changed = True
            End If
         End If
         If changed Then
            _deductiondate = Value
            PropertyHasChanged("deductiondate")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property deductions() As Decimal
      Get
         Return _deductions
      End Get
      Set(ByVal Value As Decimal)
         Dim changed As Boolean = False
         ' When there is no _ddx or its _loading flag is False, the value is clamped into the
         ' range the base helpers give for precision 11, scale 2. While _ddx reports _loading, an
         ' out-of-range value is kept as is. For example, with no _ddx, a value above
         ' MaxValuePrecisionScale(11, 2) is stored as that maximum.
         If Value > MaxValuePrecisionScale(11, 2) Then
            If _ddx Is Nothing OrElse _ddx._loading = False Then
               Value = MaxValuePrecisionScale(11, 2)
            End If
         End If
         If Value < MinValuePrecisionScale(11, 2) Then
            If _ddx Is Nothing OrElse _ddx._loading = False Then
               Value = MinValuePrecisionScale(11, 2)
            End If
         End If

         ' Clamping runs before PropertyModify, so the hook sees the clamped value and whatever it
         ' returns is stored without being clamped again.
         Value = CDec(PropertyModify("deductions", Value))

         If _deductions <> Value Then
            changed = True
         End If
         If changed Then
            _deductions = Value
            PropertyHasChanged("deductions")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property deductiontype() As Integer
      Get
         Return _deductiontype
      End Get
      Set(ByVal Value As Integer)
         Dim changed As Boolean = False

         Value = CInt(PropertyModify("deductiontype", Value))

         If _deductiontype <> Value Then
            changed = True
         End If
         If changed Then
            _deductiontype = Value
            PropertyHasChanged("deductiontype")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property editdate() As Nullable(Of Date)
      Get
         Return _editdate
      End Get
      Set(ByVal Value As Nullable(Of Date))
         Dim changed As Boolean = False

         Value = CType(PropertyModify("editdate", Value), Nullable(Of Date))

         If Not Value.HasValue Then
            If _editdate.HasValue Then
               changed = True
            End If
         Else
            If Not Value.Equals(_editdate) Then
               changed = True
            End If
         End If
         If changed Then
            _editdate = Value
            PropertyHasChanged("editdate")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property empno() As Integer
      Get
         Return _empno
      End Get
      Set(ByVal Value As Integer)
         Dim changed As Boolean = False

         Value = CInt(PropertyModify("empno", Value))

         If _empno <> Value Then
            changed = True
         End If
         If changed Then
            _empno = Value
            PropertyHasChanged("empno")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property nota() As String
      Get
         Return _nota
      End Get
      Set(ByVal Value As String)
         Dim changed As Boolean = False
         ' Strings over 250 characters are cut to their first 250 and flagged as changed before
         ' PropertyModify runs. A 300-character input whose first 250 characters match the stored
         ' text is therefore still written and still raises PropertyHasChanged.
         If Value IsNot Nothing Then
            If Value.Length > 250 Then
               Value = Value.Substring(0, 250)
               changed = True
            End If
         End If

         Value = CStr(PropertyModify("nota", Value))

         If Value Is Nothing Then
            If _nota IsNot Nothing Then
               changed = True
            End If
         Else
            ' String.Equals is ordinal and case-sensitive, so "abc" replacing "ABC" counts as a
            ' change.
            If Not Value.Equals(_nota) Then
               changed = True
            End If
         End If
         If changed Then
            _nota = Value
            PropertyHasChanged("nota")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property serverno() As Integer
      Get
         Return _serverno
      End Get
      Set(ByVal Value As Integer)
         Dim changed As Boolean = False

         Value = CInt(PropertyModify("serverno", Value))

         If _serverno <> Value Then
            changed = True
         End If
         If changed Then
            _serverno = Value
            PropertyHasChanged("serverno")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property taxpercentage() As Decimal
      Get
         Return _taxpercentage
      End Get
      Set(ByVal Value As Decimal)
         Dim changed As Boolean = False
         ' Same precision 11, scale 2 clamp as deductions; the column range is the only bound
         ' applied, and nothing here holds the value between 0 and 100.
         If Value > MaxValuePrecisionScale(11, 2) Then
            If _ddx Is Nothing OrElse _ddx._loading = False Then
               Value = MaxValuePrecisionScale(11, 2)
            End If
         End If
         If Value < MinValuePrecisionScale(11, 2) Then
            If _ddx Is Nothing OrElse _ddx._loading = False Then
               Value = MinValuePrecisionScale(11, 2)
            End If
         End If

         Value = CDec(PropertyModify("taxpercentage", Value))

         If _taxpercentage <> Value Then
            changed = True
         End If
         If changed Then
            _taxpercentage = Value
            PropertyHasChanged("taxpercentage")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property useredit() As Integer
      Get
         Return _useredit
      End Get
      Set(ByVal Value As Integer)
         Dim changed As Boolean = False

         Value = CInt(PropertyModify("useredit", Value))

         If _useredit <> Value Then
            changed = True
         End If
         If changed Then
            _useredit = Value
            PropertyHasChanged("useredit")
         End If
      End Set
   End Property


#End Region ' Properties and Methods

#Region " Data "


   ''' <summary>
   ''' Backing fields for the thirteen columns; the loaders below assign them directly and bypass
   ''' the property setters.
   ''' </summary>
   Dim _empdeductno As Integer
   Dim _branchno As Integer
   Dim _dateend As Nullable(Of Date)
   Dim _datestart As Nullable(Of Date)
   Dim _deductiondate As Nullable(Of Date)
   Dim _deductions As Decimal
   Dim _deductiontype As Integer
   Dim _editdate As Nullable(Of Date)
   Dim _empno As Integer
   Dim _nota As String
   Dim _serverno As Integer
   Dim _taxpercentage As Decimal
   Dim _useredit As Integer


#End Region ' Data

#Region "Methods for converting Objects to and from Dictionaries and DataReaders"

   ''' <summary>
   ''' Builds a fresh column-name-to-type map on each call, listing the same thirteen columns the
   ''' loaders read; SanitizeDictionary receives it together with the caller's dictionary.
   ''' </summary>
   Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim dict As New Dictionary(Of String, Type)(13)
      dict("empdeductno") = GetType(Integer)
      dict("branchno") = GetType(Integer)
      dict("dateend") = GetType(Nullable(Of Date))
      dict("datestart") = GetType(Nullable(Of Date))
      dict("deductiondate") = GetType(Nullable(Of Date))
      dict("deductions") = GetType(Decimal)
      dict("deductiontype") = GetType(Integer)
      dict("editdate") = GetType(Nullable(Of Date))
      dict("empno") = GetType(Integer)
      dict("nota") = GetType(String)
      dict("serverno") = GetType(Integer)
      dict("taxpercentage") = GetType(Decimal)
      dict("useredit") = GetType(Integer)
      Return dict
   End Function

   ''' <summary>
   ''' Returns the base SanitizeDictionary result for this class's field map; _FromDictionary calls
   ''' it when sanitize is True.
   ''' </summary>
   Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return SanitizeDictionary(_Fields, dict)
   End Function

   ''' <summary>
   ''' A missing key leaves that field as it was, so a partial dictionary updates only the columns
   ''' it names. DBNull becomes 0 for integers and decimals and Nothing for dates and strings. No
   ''' setter runs, so there is no clamping, truncation or change notification.
   ''' </summary>
   Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim value As Object = Nothing
      If dict.TryGetValue("empdeductno", value) Then
        If value Is DBNull.Value Then
          Me._empdeductno = 0
        Else
          Me._empdeductno = CInt(value)
        End If
      End If
      If dict.TryGetValue("branchno", value) Then
        If value Is DBNull.Value Then
          Me._branchno = 0
        Else
          Me._branchno = CInt(value)
        End If
      End If
      If dict.TryGetValue("dateend", value) Then
        If value Is DBNull.Value Then
          Me._dateend = Nothing
        Else
          ' CType accepts a boxed Date, and a plain Nothing (as opposed to DBNull) also converts
          ' to no date, which is what _ToDictionary writes for an empty date.
          Me._dateend = CType(value, Nullable(Of Date))
        End If
      End If
      If dict.TryGetValue("datestart", value) Then
        If value Is DBNull.Value Then
          Me._datestart = Nothing
        Else
          Me._datestart = CType(value, Nullable(Of Date))
        End If
      End If
      If dict.TryGetValue("deductiondate", value) Then
        If value Is DBNull.Value Then
          Me._deductiondate = Nothing
        Else
          Me._deductiondate = CType(value, Nullable(Of Date))
        End If
      End If
      If dict.TryGetValue("deductions", value) Then
        If value Is DBNull.Value Then
          ' Assigning Nothing to a Decimal stores 0D, so a DBNull amount loads as zero rather than
          ' as a missing value.
          Me._deductions = Nothing
        Else
          Me._deductions = CDec(value)
        End If
      End If
      If dict.TryGetValue("deductiontype", value) Then
        If value Is DBNull.Value Then
          Me._deductiontype = 0
        Else
          Me._deductiontype = CInt(value)
        End If
      End If
      If dict.TryGetValue("editdate", value) Then
        If value Is DBNull.Value Then
          Me._editdate = Nothing
        Else
          Me._editdate = CType(value, Nullable(Of Date))
        End If
      End If
      If dict.TryGetValue("empno", value) Then
        If value Is DBNull.Value Then
          Me._empno = 0
        Else
          Me._empno = CInt(value)
        End If
      End If
      If dict.TryGetValue("nota", value) Then
        If value Is DBNull.Value Then
          Me._nota = Nothing
        Else
          Me._nota = CStr(value)
        End If
      End If
      If dict.TryGetValue("serverno", value) Then
        If value Is DBNull.Value Then
          Me._serverno = 0
        Else
          Me._serverno = CInt(value)
        End If
      End If
      If dict.TryGetValue("taxpercentage", value) Then
        If value Is DBNull.Value Then
          Me._taxpercentage = Nothing
        Else
          Me._taxpercentage = CDec(value)
        End If
      End If
      If dict.TryGetValue("useredit", value) Then
        If value Is DBNull.Value Then
          Me._useredit = 0
        Else
          Me._useredit = CInt(value)
        End If
      End If
    End Sub

   ''' <summary>
   ''' Copies the raw fields out under the same keys _FromDictionary reads. Empty dates and strings
   ''' are written as Nothing rather than DBNull, and _FromDictionary turns them back into Nothing,
   ''' so the dictionary round-trips.
   ''' </summary>
   Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim dict As New Dictionary(Of String, Object)(13)
      dict("empdeductno") = Me._empdeductno
      dict("branchno") = Me._branchno
      dict("dateend") = Me._dateend
      dict("datestart") = Me._datestart
      dict("deductiondate") = Me._deductiondate
      dict("deductions") = Me._deductions
      dict("deductiontype") = Me._deductiontype
      dict("editdate") = Me._editdate
      dict("empno") = Me._empno
      dict("nota") = Me._nota
      dict("serverno") = Me._serverno
      dict("taxpercentage") = Me._taxpercentage
      dict("useredit") = Me._useredit
      Return dict
   End Function

   ''' <summary>
   ''' Loads from the reader's current row, which the caller must already have positioned, since
   ''' Read is never called here. colidx maps column names to ordinals, and a name absent from it
   ''' leaves the field untouched. The typed getters expect each column to hold a matching type, and
   ''' a column of another type can make the getter throw.
   ''' </summary>
   Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
      Dim i As Integer = 0
      If colidx.TryGetValue("empdeductno", i) Then
        If reader.IsDBNull(i) Then
          Me._empdeductno = 0
        Else
          Me._empdeductno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("branchno", i) Then
        If reader.IsDBNull(i) Then
          Me._branchno = 0
        Else
          Me._branchno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("dateend", i) Then
        If reader.IsDBNull(i) Then
          Me._dateend = Nothing
        Else
          Me._dateend = reader.GetDateTime(i)
        End If
      End If
      If colidx.TryGetValue("datestart", i) Then
        If reader.IsDBNull(i) Then
          Me._datestart = Nothing
        Else
          Me._datestart = reader.GetDateTime(i)
        End If
      End If
      If colidx.TryGetValue("deductiondate", i) Then
        If reader.IsDBNull(i) Then
          Me._deductiondate = Nothing
        Else
          Me._deductiondate = reader.GetDateTime(i)
        End If
      End If
      If colidx.TryGetValue("deductions", i) Then
        If reader.IsDBNull(i) Then
          ' As in _FromDictionary, a NULL amount becomes 0 because the field is a plain Decimal.
          Me._deductions = Nothing
        Else
          Me._deductions = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("deductiontype", i) Then
        If reader.IsDBNull(i) Then
          Me._deductiontype = 0
        Else
          Me._deductiontype = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("editdate", i) Then
        If reader.IsDBNull(i) Then
          Me._editdate = Nothing
        Else
          Me._editdate = reader.GetDateTime(i)
        End If
      End If
      If colidx.TryGetValue("empno", i) Then
        If reader.IsDBNull(i) Then
          Me._empno = 0
        Else
          Me._empno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("nota", i) Then
        If reader.IsDBNull(i) Then
          Me._nota = Nothing
        Else
          Me._nota = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("serverno", i) Then
        If reader.IsDBNull(i) Then
          Me._serverno = 0
        Else
          Me._serverno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("taxpercentage", i) Then
        If reader.IsDBNull(i) Then
          ' NULL tax percentage likewise loads as 0, with no clamp, since the setter is bypassed.
          Me._taxpercentage = Nothing
        Else
          Me._taxpercentage = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("useredit", i) Then
        If reader.IsDBNull(i) Then
          Me._useredit = 0
        Else
          Me._useredit = reader.GetInt32(i)
        End If
      End If
    End Sub

#End Region ' Methods for converting Objects to and from Dictionaries and DataReaders


End Class
End Namespace
