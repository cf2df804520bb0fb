' Maps one row of the C_REPORTSTOPRINT table onto a DDbase-derived object, with one property per
' column. Each setter caps string length, passes the value through PropertyModify and calls
' PropertyHasChanged only when the stored value really changes. Three loaders write the backing
' fields directly and skip that setter path. _FromDictionary reads a name-to-value map, optionally
' cleaned by _SanitizeDictionary against the type map from _Fields. _FromSQLReader reads a data
' reader using a name-to-ordinal map. _ToDictionary emits the same fifteen column names with the
' field values, so its output can be loaded again by _FromDictionary.
Imports System.Data
Imports melredor.DD.Common

Namespace DD.Common
    ''' <summary>
    ''' Under the data contract only DataMember-marked properties are serialized, so the
    ''' double-underscore members and reportno_NiceID are left out.
    ''' </summary>
    <Serializable(), Runtime.Serialization.DataContract()> _
    Public Class C_Reportstoprint
        Inherits DDbase

        ''' <summary>
        ''' Fixed table name; __pkcolname names the key column inside it.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "C_REPORTSTOPRINT"
            End Get
        End Property
        ''' <summary>
        ''' Gives untyped access to the key. The getter boxes reportno. The setter hands the Object
        ''' to the reportno setter, which converts it to Integer by late-bound rules, so "15" works
        ''' and "abc" throws InvalidCastException, and then runs the usual PropertyModify and change
        ''' check.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return reportno
            End Get
            Set(ByVal Value As Object)
                reportno = Value
            End Set
        End Property
        ''' <summary>
        ''' Same string as the "reportno" key used by _FromDictionary, _ToDictionary and
        ''' _FromSQLReader, so the key column name stays consistent across all of them.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "reportno"
            End Get
        End Property

        ''' <summary>
        ''' Key as plain text, e.g. 42 gives "42"; it has no DataMember attribute and is not
        ''' serialized.
        ''' </summary>
        Public ReadOnly Property reportno_NiceID() As String
            Get
                Return reportno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Backing fields like this one are written directly by the loaders, so values loaded that
        ''' way never pass through PropertyModify or raise PropertyHasChanged.
        ''' </summary>
        Private _reportno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property reportno() As Integer
            Get
                Return _reportno
            End Get
            Set(ByVal Value As Integer)
                ' Integer setter pattern: PropertyModify may replace the incoming value and its
                ' result is what gets compared, so assigning 7 while 7 is held stores nothing and
                ' makes no PropertyHasChanged call.
                Dim modified As Boolean = False
                Value = PropertyModify("reportno", Value)
                If _reportno <> Value Then modified = True
                If modified Then
                    Me._reportno = Value
                    PropertyHasChanged("reportno")
                End If
            End Set
        End Property
        Private _description As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Text over 255 characters is cut to the first 255 before anything else, and the
                ' cut alone marks the property modified. Assigning 300 characters whose first 255
                ' equal the stored text therefore still stores them and calls PropertyHasChanged.
                If Not Value Is Nothing AndAlso Value.Length > 255 Then
                    Value = Value.Substring(0, 255)
                    modified = True
                End If
                ' The cap runs only before this call, so whatever PropertyModify returns is stored
                ' as it is, whatever its length.
                Value = PropertyModify("description", Value)
                ' Null-aware comparison: Nothing over Nothing is no change, Nothing over text is a
                ' change, and otherwise String.Equals compares ordinally and case-sensitively, so
                ' "Sales" replaced by "sales" counts as a change.
                If Value Is Nothing Then
                    If _description IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_description) Then modified = True
                End If
                ' The field is written only on a change, so PropertyHasChanged fires once per real
                ' change and never for a same-value assignment.
                If modified Then
                    Me._description = Value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Plain Int32 column with no range check; any value PropertyModify returns is stored.
        ''' </summary>
        Private _empno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property empno() As Integer
            Get
                Return _empno
            End Get
            Set(ByVal Value As Integer)
                Dim modified As Boolean = False
                Value = PropertyModify("empno", Value)
                If _empno <> Value Then modified = True
                If modified Then
                    Me._empno = Value
                    PropertyHasChanged("empno")
                End If
            End Set
        End Property
        Private _fieldstoshow As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property fieldstoshow() As String
            Get
                Return _fieldstoshow
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Capped at 2000 characters, e.g. a 2500-character value keeps characters 0 to
                ' 1999 and is flagged modified even if that prefix equals the stored text.
                If Not Value Is Nothing AndAlso Value.Length > 2000 Then
                    Value = Value.Substring(0, 2000)
                    modified = True
                End If
                Value = PropertyModify("fieldstoshow", Value)
                If Value Is Nothing Then
                    If _fieldstoshow IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_fieldstoshow) Then modified = True
                End If
                If modified Then
                    Me._fieldstoshow = Value
                    PropertyHasChanged("fieldstoshow")
                End If
            End Set
        End Property
        Private _reportcode As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property reportcode() As String
            Get
                Return _reportcode
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Capped at 10 characters: "ABCDEFGHIJKL" is stored as "ABCDEFGHIJ".
                If Not Value Is Nothing AndAlso Value.Length > 10 Then
                    Value = Value.Substring(0, 10)
                    modified = True
                End If
                Value = PropertyModify("reportcode", Value)
                If Value Is Nothing Then
                    If _reportcode IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_reportcode) Then modified = True
                End If
                If modified Then
                    Me._reportcode = Value
                    PropertyHasChanged("reportcode")
                End If
            End Set
        End Property
        Private _reporttype As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property reporttype() As String
            Get
                Return _reporttype
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Capped at 20 characters, with the same rule that truncation by itself counts as
                ' a change.
                If Not Value Is Nothing AndAlso Value.Length > 20 Then
                    Value = Value.Substring(0, 20)
                    modified = True
                End If
                Value = PropertyModify("reporttype", Value)
                If Value Is Nothing Then
                    If _reporttype IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_reporttype) Then modified = True
                End If
                If modified Then
                    Me._reporttype = Value
                    PropertyHasChanged("reporttype")
                End If
            End Set
        End Property
        Private _tablefilter As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property tablefilter() As String
            Get
                Return _tablefilter
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Capped at 1000 characters before PropertyModify sees the value.
                If Not Value Is Nothing AndAlso Value.Length > 1000 Then
                    Value = Value.Substring(0, 1000)
                    modified = True
                End If
                Value = PropertyModify("tablefilter", Value)
                If Value Is Nothing Then
                    If _tablefilter IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_tablefilter) Then modified = True
                End If
                If modified Then
                    Me._tablefilter = Value
                    PropertyHasChanged("tablefilter")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The four when-integers share the integer setter pattern, and both loaders turn a NULL
        ''' column into 0 for each of them.
        ''' </summary>
        Private _whendaily As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property whendaily() As Integer
            Get
                Return _whendaily
            End Get
            Set(ByVal Value As Integer)
                Dim modified As Boolean = False
                Value = PropertyModify("whendaily", Value)
                If _whendaily <> Value Then modified = True
                If modified Then
                    Me._whendaily = Value
                    PropertyHasChanged("whendaily")
                End If
            End Set
        End Property
        Private _whenmonthly As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property whenmonthly() As Integer
            Get
                Return _whenmonthly
            End Get
            Set(ByVal Value As Integer)
                Dim modified As Boolean = False
                Value = PropertyModify("whenmonthly", Value)
                If _whenmonthly <> Value Then modified = True
                If modified Then
                    Me._whenmonthly = Value
                    PropertyHasChanged("whenmonthly")
                End If
            End Set
        End Property
        Private _whenweekly As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property whenweekly() As Integer
            Get
                Return _whenweekly
            End Get
            Set(ByVal Value As Integer)
                Dim modified As Boolean = False
                Value = PropertyModify("whenweekly", Value)
                If _whenweekly <> Value Then modified = True
                If modified Then
                    Me._whenweekly = Value
                    PropertyHasChanged("whenweekly")
                End If
            End Set
        End Property
        Private _whenyearly As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property whenyearly() As Integer
            Get
                Return _whenyearly
            End Get
            Set(ByVal Value As Integer)
                Dim modified As Boolean = False
                Value = PropertyModify("whenyearly", Value)
                If _whenyearly <> Value Then modified = True
                If modified Then
                    Me._whenyearly = Value
                    PropertyHasChanged("whenyearly")
                End If
            End Set
        End Property
        Private _formname As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property formname() As String
            Get
                Return _formname
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Capped at 300 characters, e.g. a 320-character value keeps its first 300.
                If Not Value Is Nothing AndAlso Value.Length > 300 Then
                    Value = Value.Substring(0, 300)
                    modified = True
                End If
                Value = PropertyModify("formname", Value)
                If Value Is Nothing Then
                    If _formname IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_formname) Then modified = True
                End If
                If modified Then
                    Me._formname = Value
                    PropertyHasChanged("formname")
                End If
            End Set
        End Property
        Private _column_props As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property column_props() As String
            Get
                Return _column_props
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' The only string property here with no length cap; text of any length goes
                ' straight to PropertyModify and the comparison.
                Value = PropertyModify("column_props", Value)
                If Value Is Nothing Then
                    If _column_props IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_column_props) Then modified = True
                End If
                If modified Then
                    Me._column_props = Value
                    PropertyHasChanged("column_props")
                End If
            End Set
        End Property
        ''' <summary>
        ''' A Boolean compared with &lt;&gt;; a NULL column becomes False in both loaders.
        ''' </summary>
        Private _is_preset As Boolean
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property is_preset() As Boolean
            Get
                Return _is_preset
            End Get
            Set(ByVal Value As Boolean)
                Dim modified As Boolean = False
                Value = PropertyModify("is_preset", Value)
                If _is_preset <> Value Then modified = True
                If modified Then
                    Me._is_preset = Value
                    PropertyHasChanged("is_preset")
                End If
            End Set
        End Property
        Private _preset_hash As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property preset_hash() As String
            Get
                Return _preset_hash
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Same 255-character cap as description.
                If Not Value Is Nothing AndAlso Value.Length > 255 Then
                    Value = Value.Substring(0, 255)
                    modified = True
                End If
                Value = PropertyModify("preset_hash", Value)
                If Value Is Nothing Then
                    If _preset_hash IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_preset_hash) Then modified = True
                End If
                If modified Then
                    Me._preset_hash = Value
                    PropertyHasChanged("preset_hash")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Builds a new column-to-CLR-type map for all fifteen columns on each call. It is the type
        ''' reference handed to SanitizeDictionary, so a new column must be added here as well as in
        ''' the properties, the loaders and _ToDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim retval As New Dictionary(Of String, Type)(15)
            retval("reportno") = GetType(Integer)
            retval("description") = GetType(String)
            retval("empno") = GetType(Integer)
            retval("fieldstoshow") = GetType(String)
            retval("reportcode") = GetType(String)
            retval("reporttype") = GetType(String)
            retval("tablefilter") = GetType(String)
            retval("whendaily") = GetType(Integer)
            retval("whenmonthly") = GetType(Integer)
            retval("whenweekly") = GetType(Integer)
            retval("whenyearly") = GetType(Integer)
            retval("formname") = GetType(String)
            retval("column_props") = GetType(String)
            retval("is_preset") = GetType(Boolean)
            retval("preset_hash") = GetType(String)
            Return retval
        End Function
        ''' <summary>
        ''' Shared, so a map can be cleaned without an instance; it returns whatever
        ''' SanitizeDictionary produces from this class's type map.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Assigns the fields straight from the map, so no length cap, PropertyModify or
        ''' PropertyHasChanged runs, and any key missing from the map leaves its field as it was.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' When sanitize is True, the returned map replaces the argument for every lookup
            ' below.
            If sanitize Then dict = _SanitizeDictionary(dict)
            ' o is shared by all lookups; each TryGetValue overwrites it before it is read.
            Dim o As Object = Nothing
            If dict.TryGetValue("reportno", o) Then
                ' DBNull stands for a NULL column and maps to the type's default: 0 for integers,
                ' Nothing for strings, False for is_preset.
                If o Is DBNull.Value Then
                    _reportno = 0
                Else
                    ' CType from Object uses VB conversion rules. A boxed Integer passes through
                    ' and the string "12" becomes 12. A Double 2.5 rounds to 2 by banker's
                    ' rounding and a plain Nothing becomes 0, while text that is not a number
                    ' throws InvalidCastException.
                    _reportno = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("description", o) Then
                If o Is DBNull.Value Then
                    _description = Nothing
                Else
                    ' A boxed number converts to its text, e.g. 5 to "5", and Nothing stays
                    ' Nothing. No cap applies here, so a loaded value can be longer than the
                    ' setter would allow.
                    _description = CType(o, String)
                End If
            End If
            If dict.TryGetValue("empno", o) Then
                If o Is DBNull.Value Then
                    _empno = 0
                Else
                    _empno = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("fieldstoshow", o) Then
                If o Is DBNull.Value Then
                    _fieldstoshow = Nothing
                Else
                    _fieldstoshow = CType(o, String)
                End If
            End If
            If dict.TryGetValue("reportcode", o) Then
                If o Is DBNull.Value Then
                    _reportcode = Nothing
                Else
                    _reportcode = CType(o, String)
                End If
            End If
            If dict.TryGetValue("reporttype", o) Then
                If o Is DBNull.Value Then
                    _reporttype = Nothing
                Else
                    _reporttype = CType(o, String)
                End If
            End If
            If dict.TryGetValue("tablefilter", o) Then
                If o Is DBNull.Value Then
                    _tablefilter = Nothing
                Else
                    _tablefilter = CType(o, String)
                End If
            End If
            If dict.TryGetValue("whendaily", o) Then
                If o Is DBNull.Value Then
                    _whendaily = 0
                Else
                    _whendaily = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("whenmonthly", o) Then
                If o Is DBNull.Value Then
                    _whenmonthly = 0
                Else
                    _whenmonthly = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("whenweekly", o) Then
                If o Is DBNull.Value Then
                    _whenweekly = 0
                Else
                    _whenweekly = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("whenyearly", o) Then
                If o Is DBNull.Value Then
                    _whenyearly = 0
                Else
                    _whenyearly = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("formname", o) Then
                If o Is DBNull.Value Then
                    _formname = Nothing
                Else
                    _formname = CType(o, String)
                End If
            End If
            If dict.TryGetValue("column_props", o) Then
                If o Is DBNull.Value Then
                    _column_props = Nothing
                Else
                    _column_props = CType(o, String)
                End If
            End If
            If dict.TryGetValue("is_preset", o) Then
                If o Is DBNull.Value Then
                    _is_preset = False
                Else
                    ' A boxed Boolean passes through, while a string such as "True" or a number
                    ' converts under VB rules, any nonzero number giving True.
                    _is_preset = CType(o, Boolean)
                End If
            End If
            If dict.TryGetValue("preset_hash", o) Then
                If o Is DBNull.Value Then
                    _preset_hash = Nothing
                Else
                    _preset_hash = CType(o, String)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Copies the fields rather than the properties into a new fifteen-entry map keyed by
        ''' column name. Integers and the Boolean are boxed, and NULL strings appear as Nothing
        ''' rather than DBNull, which _FromDictionary reads back as Nothing.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)(15)
            d("reportno") = _reportno
            d("description") = _description
            d("empno") = _empno
            d("fieldstoshow") = _fieldstoshow
            d("reportcode") = _reportcode
            d("reporttype") = _reporttype
            d("tablefilter") = _tablefilter
            d("whendaily") = _whendaily
            d("whenmonthly") = _whenmonthly
            d("whenweekly") = _whenweekly
            d("whenyearly") = _whenyearly
            d("formname") = _formname
            d("column_props") = _column_props
            d("is_preset") = _is_preset
            d("preset_hash") = _preset_hash
            Return d
        End Function

        ''' <summary>
        ''' Reads the reader's current row. colidx maps column names to ordinals, and a column
        ''' absent from it is skipped, so a query selecting only some columns fills only those
        ''' fields.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' idx is reused for every column and reset by each TryGetValue.
            Dim idx As Integer = 0
            If colidx.TryGetValue("reportno", idx) Then
                ' The NULL test comes first so a NULL column becomes the default instead of being
                ' read through a typed getter; the defaults match those in _FromDictionary.
                If reader.IsDBNull(idx) Then
                    _reportno = 0
                Else
                    ' Typed getters per column: GetInt32 for reportno, empno and the
                    ' when-integers, GetBoolean for is_preset, and GetString for the other text
                    ' columns.
                    _reportno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("empno", idx) Then
                If reader.IsDBNull(idx) Then
                    _empno = 0
                Else
                    _empno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("fieldstoshow", idx) Then
                If reader.IsDBNull(idx) Then
                    _fieldstoshow = Nothing
                Else
                    _fieldstoshow = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("reportcode", idx) Then
                If reader.IsDBNull(idx) Then
                    _reportcode = Nothing
                Else
                    _reportcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("reporttype", idx) Then
                If reader.IsDBNull(idx) Then
                    _reporttype = Nothing
                Else
                    _reporttype = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("tablefilter", idx) Then
                If reader.IsDBNull(idx) Then
                    _tablefilter = Nothing
                Else
                    _tablefilter = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("whendaily", idx) Then
                If reader.IsDBNull(idx) Then
                    _whendaily = 0
                Else
                    _whendaily = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("whenmonthly", idx) Then
                If reader.IsDBNull(idx) Then
                    _whenmonthly = 0
                Else
                    _whenmonthly = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("whenweekly", idx) Then
                If reader.IsDBNull(idx) Then
                    _whenweekly = 0
                Else
                    _whenweekly = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("whenyearly", idx) Then
                If reader.IsDBNull(idx) Then
                    _whenyearly = 0
                Else
                    _whenyearly = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("formname", idx) Then
                If reader.IsDBNull(idx) Then
                    _formname = Nothing
                Else
                    _formname = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("column_props", idx) Then
                If reader.IsDBNull(idx) Then
                    _column_props = Nothing
                Else
                    _column_props = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("is_preset", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_preset = False
                Else
                    ' The column is read with GetBoolean, matching the Boolean type _Fields
                    ' records for is_preset.
                    _is_preset = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("preset_hash", idx) Then
                If reader.IsDBNull(idx) Then
                    _preset_hash = Nothing
                Else
                    _preset_hash = reader.GetString(idx)
                End If
            End If
        End Sub
    End Class
End Namespace
