' Maps one row of the EMP_DISCIPLINE table onto an object with twelve typed fields, keyed by
' disciplineno. Each public setter passes the new value through PropertyModify, compares the
' result with the stored field, and only on a difference stores it and calls PropertyHasChanged.
' _FromDictionary and _FromSQLReader fill the private backing fields directly, so loading skips
' PropertyModify, the string length limits and PropertyHasChanged. _ToDictionary writes those same
' fields back out under the same lower-case names. _Fields supplies the name-to-type map that
' _SanitizeDictionary hands to the base class before a dictionary load.
Imports melredor.utils.SharedMethods

Namespace DD.Employee
    <Serializable, Runtime.Serialization.DataContract()>
    Public Class Emp_Discipline
        Inherits DDbase


#Region "Base Class Properties"
        ''---------------------------- GENERATED CODE BELOW --------------------------------''
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                ' Table name this object maps to; the column list in the comment block below
                ' describes this table.
                Return "EMP_DISCIPLINE"
            End Get
        End Property
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                ' The generic key reads straight from disciplineno, so it is whatever that
                ' property holds, including 0 for a new or never-loaded object.
                Return disciplineno
            End Get
            Set(value As Object)
                ' CInt accepts any value convertible to Integer, so "17" becomes 17 and Nothing
                ' becomes 0. The assignment goes through the disciplineno setter, so
                ' PropertyModify and change tracking apply to key changes too.
                disciplineno = CInt(value)
            End Set
        End Property
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                ' Must match the key name used by _Fields, _FromDictionary, _ToDictionary and the
                ' reader column map, which all spell it "disciplineno".
                Return "disciplineno"
            End Get
        End Property
        Public ReadOnly Property disciplineno_NiceID As String
            Get
                ' Plain decimal text of the key, for example 42 gives "42"; no padding or prefix
                ' is added.
                Return disciplineno.ToString
            End Get
        End Property
#End Region

        'Name                                      Code
        'DISCIPLINENO                              int
        'BRANCHNO                                  int                Branch, or Subsidiary Identifier
        'DATEDISCIPLINE                            TIMESTAMP          Date Discipline Action was Taken
        'DATEREMINDER                              TIMESTAMP          Date to be reminded of Situation
        'EDITDATE                                  TIMESTAMP          Datestamp of last Edit to Record
        'EMPNO                                     int                Employee ID Number
        'EXPLANATION                               VARCHAR(255)       Extended Explanation of Situation
        'INTERVIEWER                               VARCHAR(50)        Person Conducting Interview
        'REASON                                    VARCHAR(255)       Reason for Discipline
        'RESULT                                    VARCHAR(255)       Result of Discipline
        'SERVERNO                                  int                Server Number
        'USEREDIT                                  int                Userno of Last Edit to Record

        <Runtime.Serialization.DataMember()>
        Public Overridable Property disciplineno As Integer
            Get
                Return _disciplineno
            End Get
            Set(value As Integer)
                ' The same pattern repeats in every Integer setter: track whether anything
                ' differs, and notify only then.
                Dim changed As Boolean = False
                ' PropertyModify may hand back a different value, and the comparison below uses
                ' that returned value rather than the caller's.
                value = PropertyModify("disciplineno", value)

                ' Assigning the value already held, for example 5 over 5, leaves the field alone
                ' and raises no PropertyHasChanged.
                If _disciplineno <> value Then
                    changed = True
                End If

                If changed Then
                    _disciplineno = value
                    PropertyHasChanged("disciplineno")
                End If
            End Set
        End Property
        Private _disciplineno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property branchno As Integer
            Get
                Return _branchno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("branchno", value)

                If _branchno <> value Then
                    changed = True
                End If

                If changed Then
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property
        Private _branchno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property datediscipline As Nullable(Of Date)
            Get
                Return _datediscipline
            End Get
            Set(value As Nullable(Of Date))
                Dim changed As Boolean = False
                ' Date setters compare Nullable values, so Nothing over Nothing is no change,
                ' while Nothing over a date, or a date over Nothing, is a change.
                value = PropertyModify("datediscipline", value)

                If Not value.HasValue Then
                    If _datediscipline.HasValue Then
                        changed = True
                    End If
                Else
                    ' Date equality compares ticks only, so the same instant with a different
                    ' DateTimeKind counts as unchanged.
                    If Not value.Equals(_datediscipline) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _datediscipline = value
                    PropertyHasChanged("datediscipline")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Nothing here means no date is set; the loaders below also map database NULL to Nothing.
        ''' </summary>
        Private _datediscipline As Nullable(Of Date)
        <Runtime.Serialization.DataMember()>
        Public Overridable Property datereminder As Nullable(Of Date)
            Get
                Return _datereminder
            End Get
            Set(value As Nullable(Of Date))
                Dim changed As Boolean = False
                value = PropertyModify("datereminder", value)

                If Not value.HasValue Then
                    If _datereminder.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_datereminder) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _datereminder = value
                    PropertyHasChanged("datereminder")
                End If
            End Set
        End Property
        Private _datereminder As Nullable(Of Date)
        <Runtime.Serialization.DataMember()>
        Public Overridable Property editdate As Nullable(Of Date)
            Get
                Return _editdate
            End Get
            Set(value As Nullable(Of Date))
                Dim changed As Boolean = False
                value = PropertyModify("editdate", value)

                If Not value.HasValue Then
                    If _editdate.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_editdate) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Held like the other dates; no code in this class sets it automatically when a property
        ''' is edited.
        ''' </summary>
        Private _editdate As Nullable(Of Date)
        <Runtime.Serialization.DataMember()>
        Public Overridable Property empno As Integer
            Get
                Return _empno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("empno", value)

                If _empno <> value Then
                    changed = True
                End If

                If changed Then
                    _empno = value
                    PropertyHasChanged("empno")
                End If
            End Set
        End Property
        Private _empno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property explanation As String
            Get
                Return _explanation
            End Get
            Set(value As String)
                Dim changed As Boolean = False

                ' Strings are cut to the column width before PropertyModify runs, so
                ' PropertyModify only ever sees at most 255 characters, and nothing limits what it
                ' returns.
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        ' Truncation alone marks the property changed, so a 300-character value
                        ' whose first 255 characters equal the stored text still stores it again
                        ' and still raises PropertyHasChanged.
                        changed = True
                    End If
                End If

                value = PropertyModify("explanation", value)

                ' A Nothing value clears the field only if something was stored. Otherwise
                ' String.Equals compares case-sensitively by ordinal, so "Smith" over "smith"
                ' counts as a change.
                If value Is Nothing Then
                    If _explanation IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_explanation) Then
                    changed = True
                End If

                If changed Then
                    _explanation = value
                    PropertyHasChanged("explanation")
                End If
            End Set
        End Property
        Private _explanation As String
        <Runtime.Serialization.DataMember()>
        Public Overridable Property interviewer As String
            Get
                Return _interviewer
            End Get
            Set(value As String)
                Dim changed As Boolean = False

                If value IsNot Nothing Then
                    ' Limit of 50 matches VARCHAR(50) for INTERVIEWER; the three longer text
                    ' fields use 255.
                    If value.Length > 50 Then
                        value = value.Substring(0, 50)
                        changed = True
                    End If
                End If

                value = PropertyModify("interviewer", value)

                If value Is Nothing Then
                    If _interviewer IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_interviewer) Then
                    changed = True
                End If

                If changed Then
                    _interviewer = value
                    PropertyHasChanged("interviewer")
                End If
            End Set
        End Property
        Private _interviewer As String
        <Runtime.Serialization.DataMember()>
        Public Overridable Property reason As String
            Get
                Return _reason
            End Get
            Set(value As String)
                Dim changed As Boolean = False

                If value IsNot Nothing Then
                    ' Same 255-character cut as explanation, applied before PropertyModify.
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If

                value = PropertyModify("reason", value)

                If value Is Nothing Then
                    If _reason IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_reason) Then
                    changed = True
                End If

                If changed Then
                    _reason = value
                    PropertyHasChanged("reason")
                End If
            End Set
        End Property
        Private _reason As String
        <Runtime.Serialization.DataMember()>
        Public Overridable Property result As String
            Get
                Return _result
            End Get
            Set(value As String)
                Dim changed As Boolean = False

                If value IsNot Nothing Then
                    ' Same truncation rule; an empty string is kept as empty, not turned into
                    ' Nothing.
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If

                value = PropertyModify("result", value)

                If value Is Nothing Then
                    If _result IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_result) Then
                    changed = True
                End If

                If changed Then
                    _result = value
                    PropertyHasChanged("result")
                End If
            End Set
        End Property
        Private _result As String
        <Runtime.Serialization.DataMember()>
        Public Overridable Property serverno As Integer
            Get
                Return _serverno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("serverno", value)

                If _serverno <> value Then
                    changed = True
                End If

                If changed Then
                    _serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property
        Private _serverno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property useredit As Integer
            Get
                Return _useredit
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("useredit", value)

                If _useredit <> value Then
                    changed = True
                End If

                If changed Then
                    _useredit = value
                    PropertyHasChanged("useredit")
                End If
            End Set
        End Property
        Private _useredit As Integer


        '-------------------END GENERATED CODE -----------------------

        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Capacity 12 equals the number of fields listed; keys and types here must match the
            ' properties for sanitizing to cover every column.
            Dim temp As New Dictionary(Of String, Type)(12)
            temp("disciplineno") = GetType(Integer)
            temp("branchno") = GetType(Integer)
            temp("datediscipline") = GetType(Nullable(Of Date))
            temp("datereminder") = GetType(Nullable(Of Date))
            temp("editdate") = GetType(Nullable(Of Date))
            temp("empno") = GetType(Integer)
            temp("explanation") = GetType(String)
            temp("interviewer") = GetType(String)
            temp("reason") = GetType(String)
            temp("result") = GetType(String)
            temp("serverno") = GetType(Integer)
            temp("useredit") = GetType(Integer)
            Return temp
        End Function

        ''' <summary>
        ''' Delegates to the base class with this class's field-type map; the incoming dictionary is
        ''' passed on unchanged by this method.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' Sanitizing happens before any lookup, so every read below sees the dictionary the
            ' base class returned, not the caller's original.
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If

            ' One holder is reused for every lookup; TryGetValue overwrites it each time, so no
            ' value leaks from one key to the next.
            Dim val As Object = Nothing
            ' A key that is absent leaves its field as it was, so a partial dictionary updates
            ' only the columns it names.
            If dict.TryGetValue("disciplineno", val) Then
                If val Is DBNull.Value Then
                    ' DBNull becomes 0 for every Integer field, so afterwards a NULL column cannot
                    ' be told apart from a stored 0.
                    _disciplineno = 0
                Else
                    ' CInt converts widely: a Long 7 or the string "7" gives 7, a Double 2.5
                    ' rounds to 2, and a value outside Int32 range raises OverflowException.
                    _disciplineno = CInt(val)
                End If
            End If
            If dict.TryGetValue("branchno", val) Then
                If val Is DBNull.Value Then
                    _branchno = 0
                Else
                    _branchno = CInt(val)
                End If
            End If
            If dict.TryGetValue("datediscipline", val) Then
                If val Is DBNull.Value Then
                    ' A DBNull date becomes Nothing, matching what the date setters treat as "no
                    ' date".
                    _datediscipline = Nothing
                Else
                    ' A boxed Date converts to a Nullable with that value, and a Nothing entry
                    ' gives Nothing, which matches what _ToDictionary writes for an empty date.
                    _datediscipline = CType(val, Nullable(Of Date))
                End If
            End If
            If dict.TryGetValue("datereminder", val) Then
                If val Is DBNull.Value Then
                    _datereminder = Nothing
                Else
                    _datereminder = CType(val, Nullable(Of Date))
                End If
            End If
            If dict.TryGetValue("editdate", val) Then
                If val Is DBNull.Value Then
                    _editdate = Nothing
                Else
                    _editdate = CType(val, Nullable(Of Date))
                End If
            End If
            If dict.TryGetValue("empno", val) Then
                If val Is DBNull.Value Then
                    _empno = 0
                Else
                    _empno = CInt(val)
                End If
            End If
            If dict.TryGetValue("explanation", val) Then
                If val Is DBNull.Value Then
                    _explanation = Nothing
                Else
                    ' Strings loaded here bypass the setter, so they are stored at full length
                    ' even when longer than the column width the setters enforce.
                    _explanation = CStr(val)
                End If
            End If
            If dict.TryGetValue("interviewer", val) Then
                If val Is DBNull.Value Then
                    _interviewer = Nothing
                Else
                    _interviewer = CStr(val)
                End If
            End If
            If dict.TryGetValue("reason", val) Then
                If val Is DBNull.Value Then
                    _reason = Nothing
                Else
                    _reason = CStr(val)
                End If
            End If
            If dict.TryGetValue("result", val) Then
                If val Is DBNull.Value Then
                    _result = Nothing
                Else
                    ' CStr also turns non-string values into text, for example an Integer 5
                    ' becomes "5".
                    _result = CStr(val)
                End If
            End If
            If dict.TryGetValue("serverno", val) Then
                If val Is DBNull.Value Then
                    _serverno = 0
                Else
                    _serverno = CInt(val)
                End If
            End If
            If dict.TryGetValue("useredit", val) Then
                If val Is DBNull.Value Then
                    _useredit = 0
                Else
                    ' Last field; the load writes every matching field and never calls
                    ' PropertyHasChanged.
                    _useredit = CInt(val)
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            ' Reads the backing fields, not the properties, so PropertyModify is not applied on
            ' the way out.
            Dim dict As New Dictionary(Of String, Object)(12)
            dict("disciplineno") = _disciplineno
            dict("branchno") = _branchno
            ' A date with no value boxes as Nothing, not DBNull, so callers writing to a database
            ' must handle Nothing themselves.
            dict("datediscipline") = _datediscipline
            dict("datereminder") = _datereminder
            dict("editdate") = _editdate
            dict("empno") = _empno
            ' Unset strings are emitted as Nothing, which _FromDictionary reads back as Nothing
            ' through CStr.
            dict("explanation") = _explanation
            dict("interviewer") = _interviewer
            dict("reason") = _reason
            dict("result") = _result
            dict("serverno") = _serverno
            dict("useredit") = _useredit
            Return dict
        End Function
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' One ordinal variable is reused; colidx maps column names to reader positions, so
            ' column order in the query does not matter.
            Dim ord As Integer = 0
            ' The empty branch means a column missing from colidx leaves its field untouched, in
            ' the same way as an absent dictionary key.
            If Not colidx.TryGetValue("disciplineno", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                ' A NULL integer column becomes 0, as in the dictionary path.
                _disciplineno = 0
            Else
                ' GetInt32 reads the column as a 32-bit integer, so the column should be the int
                ' type listed in the table comment.
                _disciplineno = reader.GetInt32(ord)
            End If
            If Not colidx.TryGetValue("branchno", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _branchno = 0
            Else
                _branchno = reader.GetInt32(ord)
            End If
            If Not colidx.TryGetValue("datediscipline", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _datediscipline = Nothing
            Else
                ' GetDateTime returns a plain Date, which is widened into the Nullable field.
                _datediscipline = reader.GetDateTime(ord)
            End If
            If Not colidx.TryGetValue("datereminder", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _datereminder = Nothing
            Else
                _datereminder = reader.GetDateTime(ord)
            End If
            If Not colidx.TryGetValue("editdate", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(ord)
            End If
            If Not colidx.TryGetValue("empno", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _empno = 0
            Else
                _empno = reader.GetInt32(ord)
            End If
            If Not colidx.TryGetValue("explanation", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _explanation = Nothing
            Else
                ' Text from the reader is stored at full length; the setter truncation rules do
                ' not run on this path.
                _explanation = reader.GetString(ord)
            End If
            If Not colidx.TryGetValue("interviewer", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _interviewer = Nothing
            Else
                _interviewer = reader.GetString(ord)
            End If
            If Not colidx.TryGetValue("reason", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _reason = Nothing
            Else
                ' Same null and text handling as explanation and interviewer.
                _reason = reader.GetString(ord)
            End If
            If Not colidx.TryGetValue("result", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _result = Nothing
            Else
                _result = reader.GetString(ord)
            End If
            If Not colidx.TryGetValue("serverno", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                ' Server number follows the integer rule: absent column leaves the field, NULL
                ' gives 0, otherwise GetInt32.
                _serverno = 0
            Else
                _serverno = reader.GetInt32(ord)
            End If
            If Not colidx.TryGetValue("useredit", ord) Then
            ElseIf reader.IsDBNull(ord) Then
                _useredit = 0
            Else
                ' Last read; the method does not advance the reader, so it fills the object from
                ' the current row only.
                _useredit = reader.GetInt32(ord)
            End If
        End Sub
    End Class

End Namespace
