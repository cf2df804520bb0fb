' Maps one row of the EMP_PENSIONFUND table onto a change-tracked record of seven columns: the
' integer key, four text columns and two decimal percentages. Each public setter first bounds the
' value, truncating text or clamping decimals, then passes it through PropertyModify and stores it
' and calls PropertyHasChanged only when the result differs from the stored value. The loaders
' _FromDictionary and _FromSQLReader write the backing fields directly, so loading skips
' truncation, PropertyModify and change notification. _ToDictionary reads the same backing fields
' back out under the same seven keys that _Fields lists, so the key strings in all four places
' must stay identical.
Namespace DD.Employee

''' <summary>
''' Only the seven column properties carry DataMember, so data-contract serialization transfers
''' column values and leaves out the table, key and column-name metadata, which are marked
''' IgnoreDataMember.
''' </summary>
<System.Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Emp_Pensionfund
    Inherits DDbase

    <System.Runtime.Serialization.IgnoreDataMember()>
    Overrides ReadOnly Property __table As String
        Get
            Return "EMP_PENSIONFUND"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Overrides Property __primarykey As Object
        Get
            Return pensionfundno
        End Get
        Set(value As Object)
            pensionfundno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Overrides ReadOnly Property __pkcolname As String
        Get
            Return "pensionfundno"
        End Get
    End Property

    ''' <summary>
    ''' Plain decimal text of the key, for example 42 gives "42"; a key loaded as NULL reads back as
    ''' "0".
    ''' </summary>
    Public ReadOnly Property pensionfundno_NiceID As String
        Get
            Return pensionfundno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Holds the key; the loaders assign it directly, bypassing the setter below.
    ''' </summary>
    Private _pensionfundno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property pensionfundno As Integer
        Get
            Return Me._pensionfundno 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' PropertyModify may substitute the incoming value, and the comparison uses what it
            ' returns, so a substitution equal to the stored key raises no change.
            Value = PropertyModify("pensionfundno", Value)
            If Me._pensionfundno <> Value Then
                valueChanged = True
            End If
            If valueChanged Then
                Me._pensionfundno = Value
                PropertyHasChanged("pensionfundno")
            End If
        End Set
    End Property
    Private _contacts As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property contacts As String
        Get
            Return Me._contacts 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Text over 255 characters keeps only its first 255, for example 300 characters become
            ' 255. The flag is set before the comparison, so an over-long value still stores and
            ' notifies even when its first 255 characters equal the stored text.
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                valueChanged = True
            End If
            Value = PropertyModify("contacts", Value)
            ' Nothing and a string always count as different, including the empty string "".
            ' String.Equals is ordinal and case-sensitive, so "abc" against "ABC" is a change.
            If Value Is Nothing Then
                If Me._contacts IsNot Nothing Then
                    valueChanged = True
                End If
            Else
                If Not Value.Equals(Me._contacts) Then
                    valueChanged = True
                End If
            End If
            If valueChanged Then
                Me._contacts = Value
                PropertyHasChanged("contacts")
            End If
        End Set
    End Property
    Private _employee_perc As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property employee_perc As Decimal
        Get
            Return Me._employee_perc 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Values above the bound for (12, 2) are replaced by that bound, and values below the
            ' lower bound by that one, unless _ddx exists and its _loading flag is set. In that
            ' case the out-of-range value passes through unchanged.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            ' PropertyModify runs after clamping, so whatever it returns is stored without being
            ' clamped again.
            Value = PropertyModify("employee_perc", Value)
            If Me._employee_perc <> Value Then
                valueChanged = True
            End If
            If valueChanged Then
                Me._employee_perc = Value
                PropertyHasChanged("employee_perc")
            End If
        End Set
    End Property
    Private _employer_perc As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property employer_perc As Decimal
        Get
            Return Me._employer_perc 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Same clamping and loading exemption as employee_perc, with the same (12, 2) bounds.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("employer_perc", Value)
            If Me._employer_perc <> Value Then
                valueChanged = True
            End If
            If valueChanged Then
                Me._employer_perc = Value
                PropertyHasChanged("employer_perc")
            End If
        End Set
    End Property
    Private _nota As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property nota As String
        Get
            Return Me._nota 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Capped at 255 characters, with the same truncate-then-compare behaviour as contacts.
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                valueChanged = True
            End If
            Value = PropertyModify("nota", Value)
            If Value Is Nothing Then
                If Me._nota IsNot Nothing Then
                    valueChanged = True
                End If
            Else
                If Not Value.Equals(Me._nota) Then
                    valueChanged = True
                End If
            End If
            If valueChanged Then
                Me._nota = Value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    Private _pensionfund As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property pensionfund As String
        Get
            Return Me._pensionfund 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Capped at 150 characters rather than 255, for example 200 characters keep the first
            ' 150.
            If Value IsNot Nothing AndAlso Value.Length > 150 Then
                Value = Value.Substring(0, 150)
                valueChanged = True
            End If
            Value = PropertyModify("pensionfund", Value)
            If Value Is Nothing Then
                If Me._pensionfund IsNot Nothing Then
                    valueChanged = True
                End If
            Else
                If Not Value.Equals(Me._pensionfund) Then
                    valueChanged = True
                End If
            End If
            If valueChanged Then
                Me._pensionfund = Value
                PropertyHasChanged("pensionfund")
            End If
        End Set
    End Property
    Private _telnumbers As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property telnumbers As String
        Get
            Return Me._telnumbers 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Capped at 255 characters, as for contacts.
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                valueChanged = True
            End If
            Value = PropertyModify("telnumbers", Value)
            If Value Is Nothing Then
                If Me._telnumbers IsNot Nothing Then
                    valueChanged = True
                End If
            Else
                If Not Value.Equals(Me._telnumbers) Then
                    valueChanged = True
                End If
            End If
            If valueChanged Then
                Me._telnumbers = Value
                PropertyHasChanged("telnumbers")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Column-name to CLR-type map used only for sanitizing. It is rebuilt on every call, and its
    ''' seven entries must match the keys used by the loaders and by _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim result As New Dictionary(Of String, Type)(7) From {
               _
            {"pensionfundno", GetType(Integer)},
               _
            {"contacts", GetType(String)},
               _
            {"employee_perc", GetType(Decimal)},
               _
            {"employer_perc", GetType(Decimal)},
               _
            {"nota", GetType(String)},
               _
            {"pensionfund", GetType(String)},
               _
            {"telnumbers", GetType(String)}
           }
        Return result
    End Function
    Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' The sanitizing itself happens in the base class; this class supplies only its field map.
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Sanitizing, when requested, happens before any key is read, so the lookups below see the
        ' sanitized dictionary.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim _val As Object = Nothing
        ' A missing key leaves the field as it is, so a partial dictionary updates only the
        ' columns it names. DBNull sets the field to Nothing, which for Integer is 0.
        If dict.TryGetValue("pensionfundno", _val) Then
            If _val Is DBNull.Value Then
                _pensionfundno = Nothing
            Else
                ' CType follows VB conversion rules, so a boxed "12" becomes 12, while text such
                ' as "abc" throws InvalidCastException partway through the load.
                _pensionfundno = CType(_val, Integer)
            End If
        End If
        If dict.TryGetValue("contacts", _val) Then
            If _val Is DBNull.Value Then
                _contacts = Nothing
            Else
                _contacts = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("employee_perc", _val) Then
            If _val Is DBNull.Value Then
                _employee_perc = Nothing
            Else
                ' Unlike the setter, no clamping is applied here, so an out-of-range decimal is
                ' stored as given.
                _employee_perc = CType(_val, Decimal)
            End If
        End If
        If dict.TryGetValue("employer_perc", _val) Then
            If _val Is DBNull.Value Then
                _employer_perc = Nothing
            Else
                _employer_perc = CType(_val, Decimal)
            End If
        End If
        If dict.TryGetValue("nota", _val) Then
            If _val Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("pensionfund", _val) Then
            If _val Is DBNull.Value Then
                _pensionfund = Nothing
            Else
                _pensionfund = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("telnumbers", _val) Then
            If _val Is DBNull.Value Then
                _telnumbers = Nothing
            Else
                _telnumbers = CType(_val, String)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Snapshot of the backing fields keyed by column name. A null string stays Nothing rather than
    ''' DBNull, and numbers are boxed Integer and Decimal values.
    ''' </summary>
    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)(7) From {
                _
            {"pensionfundno", Me._pensionfundno},
                _
            {"contacts", Me._contacts},
                _
            {"employee_perc", Me._employee_perc},
                _
            {"employer_perc", Me._employer_perc},
                _
            {"nota", Me._nota},
                _
            {"pensionfund", Me._pensionfund},
                _
            {"telnumbers", Me._telnumbers}
            }
        Return result
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column absent from it is skipped, so a query
    ''' selecting fewer columns leaves the other fields untouched.
    ''' </summary>
    Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("pensionfundno", idx) Then
            If reader.IsDBNull(idx) Then
                _pensionfundno = Nothing
            Else
                ' GetInt32 requires the column to hold a 32-bit integer; the reader raises its own
                ' exception for other types.
                _pensionfundno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("contacts", idx) Then
            If reader.IsDBNull(idx) Then
                _contacts = Nothing
            Else
                _contacts = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("employee_perc", idx) Then
            If reader.IsDBNull(idx) Then
                _employee_perc = Nothing
            Else
                ' Math.Min only caps from above: a value over the (12, 2) bound is lowered to it,
                ' while a value below the lower bound is kept as read.
                _employee_perc = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("employer_perc", idx) Then
            If reader.IsDBNull(idx) Then
                _employer_perc = Nothing
            Else
                _employer_perc = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("nota", idx) Then
            If reader.IsDBNull(idx) Then
                _nota = Nothing
            Else
                ' Text from the reader is not truncated, so strings longer than the setter limits
                ' can enter through this path.
                _nota = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("pensionfund", idx) Then
            If reader.IsDBNull(idx) Then
                _pensionfund = Nothing
            Else
                _pensionfund = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("telnumbers", idx) Then
            If reader.IsDBNull(idx) Then
                _telnumbers = Nothing
            Else
                _telnumbers = reader.GetString(idx)
            End If
        End If
    End Sub

End Class
End Namespace
