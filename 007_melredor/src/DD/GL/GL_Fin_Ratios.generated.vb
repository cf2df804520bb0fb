' Maps one row of GL_FIN_RATIOS, keyed by ratio_no: text fields for code, description, expression,
' classification and note, a nullable Int16 industry, and two decimal figures, benchmark and
' planned_ratio. Each setter trims strings to a fixed length or clamps decimals to the bounds from
' Main. It then passes the result through PropertyModify and calls PropertyHasChanged only when
' the stored value differs or a string was trimmed. _FromDictionary and _FromSQLReader fill the
' backing fields directly without any of that setter logic, and _ToDictionary returns them keyed
' by column name. _Fields supplies the name-to-type map that _SanitizeDictionary uses.
Imports System
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports ServiceStack.Text
Imports melredor.DD

Namespace DD.GL
  <Serializable()> _
  <DataContract()> _
  Public Class Gl_Fin_Ratios
    Inherits DDbase

    ''' <summary>
    ''' Primary key value; it becomes 0 when _FromDictionary or _FromSQLReader meets a DBNull for
    ''' it.
    ''' </summary>
    Private _ratio_no As Integer
    Private _ratio_code As String
    Private _description As String
    Private _expr As String
    Private _industry As System.Nullable(Of Int16)
    Private _benchmark As Decimal
    Private _classification As String
    Private _planned_ratio As Decimal
    Private _nota As String

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
      Get
        Return "GL_FIN_RATIOS"
      End Get
    End Property

    ''' <summary>
    ''' Reads and writes go through the ratio_no property, so setting the key here also runs
    ''' PropertyModify and change notification.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
      Get
        Return ratio_no
      End Get
      Set(ByVal value As Object)
        ratio_no = value
      End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
      Get
        Return "ratio_no"
      End Get
    End Property

    Public ReadOnly Property ratio_no_NiceID() As String
      Get
        Return ratio_no.ToString
      End Get
    End Property

    <DataMember()> _
     Public Overridable Property ratio_no() As Integer
      Get
        Return _ratio_no
      End Get
      Set(ByVal value As Integer)
        Dim changed As Boolean = False
        ' The comparison uses whatever PropertyModify returns, so an unchanged result raises no
        ' event.
        value = Me.PropertyModify("ratio_no", value)

        If Not Me._ratio_no = value Then changed = True
        If changed Then
          Me._ratio_no = value
          Me.PropertyHasChanged("ratio_no")
        End If
      End Set
    End Property


    <DataMember()> _
    Public Overridable Property ratio_code() As String
      Get
        Return _ratio_code
      End Get
      Set(ByVal value As String)
        Dim changed As Boolean = False
        ' Strings longer than 20 characters keep only their first 20, so a 25-character code loses
        ' its last 5. Trimming sets changed directly, so the event fires even if the trimmed text
        ' equals the stored code.
        If Not value Is Nothing AndAlso value.Length > 20 Then
          value = value.Substring(0, 20)
          changed = True
        End If

        value = Me.PropertyModify("ratio_code", value)

        ' Nothing replacing a stored string counts as a change. Otherwise String.Equals compares
        ' ordinally and case-sensitively, so "abc" replacing "ABC" is a change.
        If value Is Nothing Then
          If Not Me._ratio_code Is Nothing Then changed = True
        ElseIf Not value.Equals(Me._ratio_code) Then
          changed = True
        End If
        If changed Then
          Me._ratio_code = value
          Me.PropertyHasChanged("ratio_code")
        End If
      End Set
    End Property

    <DataMember()> _
    Public Overridable Property description() As String
      Get
        Return _description
      End Get
      Set(ByVal value As String)
        Dim changed As Boolean = False
        ' description, expr and nota follow the same trim-then-compare rule with a 350-character
        ' limit.
        If Not value Is Nothing AndAlso value.Length > 350 Then
          value = value.Substring(0, 350)
          changed = True
        End If

        value = Me.PropertyModify("description", value)

        If value Is Nothing Then
          If Not Me._description Is Nothing Then changed = True
        ElseIf Not value.Equals(Me._description) Then
          changed = True
        End If
        If changed Then
          Me._description = value
          Me.PropertyHasChanged("description")
        End If
      End Set
    End Property

    <DataMember()> _
    Public Overridable Property expr() As String
      Get
        Return _expr
      End Get
      Set(ByVal value As String)
        Dim changed As Boolean = False
        If Not value Is Nothing AndAlso value.Length > 350 Then
          value = value.Substring(0, 350)
          changed = True
        End If

        value = Me.PropertyModify("expr", value)

        If value Is Nothing Then
          If Not Me._expr Is Nothing Then changed = True
        ElseIf Not value.Equals(Me._expr) Then
          changed = True
        End If
        If changed Then
          Me._expr = value
          Me.PropertyHasChanged("expr")
        End If
      End Set
    End Property

    <DataMember()> _
      Public Overridable Property industry() As System.Nullable(Of Int16)
      Get
        Return _industry
      End Get
      Set(ByVal value As System.Nullable(Of Int16))
        Dim changed As Boolean = False
        ' industry has no length or range rule and no zero-to-Nothing mapping: 0 is stored as a
        ' real value, and only Nothing means no industry.
        value = Me.PropertyModify("industry", value)

        If value Is Nothing Then
          If Not Me._industry Is Nothing Then changed = True
        ElseIf Not value.Equals(Me._industry) Then
          changed = True
        End If
        If changed Then
          Me._industry = value
          Me.PropertyHasChanged("industry")
        End If
      End Set
    End Property

    <DataMember()> _
      Public Overridable Property benchmark() As Decimal
      Get
        Return _benchmark
      End Get
      Set(ByVal value As Decimal)
        Dim changed As Boolean = False
        ' A value above the Main.MaxValuePrecisionScale(12, 2) bound, or below the
        ' Main.MinValuePrecisionScale(12, 2) bound, is replaced by that bound. While the attached
        ' context is loading, the raw value is kept instead.
        If value > Main.MaxValuePrecisionScale(12, 2) Then
          If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
            value = Main.MaxValuePrecisionScale(12, 2)
          End If
        End If
        If value < Main.MinValuePrecisionScale(12, 2) Then
          If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
            value = Main.MinValuePrecisionScale(12, 2)
          End If
        End If

        value = Me.PropertyModify("benchmark", value)

        ' Decimal equality ignores trailing zeros, so 1.5 replacing 1.50 is not a change and
        ' raises no event.
        If Not Me._benchmark = value Then changed = True
        If changed Then
          Me._benchmark = value
          Me.PropertyHasChanged("benchmark")
        End If
      End Set
    End Property

    <DataMember()> _
    Public Overridable Property classification() As String
      Get
        Return _classification
      End Get
      Set(ByVal value As String)
        Dim changed As Boolean = False
        ' classification is cut to its first 50 characters, with the same forced change flag as
        ' the other trimmed strings.
        If Not value Is Nothing AndAlso value.Length > 50 Then
          value = value.Substring(0, 50)
          changed = True
        End If

        value = Me.PropertyModify("classification", value)

        If value Is Nothing Then
          If Not Me._classification Is Nothing Then changed = True
        ElseIf Not value.Equals(Me._classification) Then
          changed = True
        End If
        If changed Then
          Me._classification = value
          Me.PropertyHasChanged("classification")
        End If
      End Set
    End Property

    <DataMember()> _
      Public Overridable Property planned_ratio() As Decimal
      Get
        Return _planned_ratio
      End Get
      Set(ByVal value As Decimal)
        Dim changed As Boolean = False
        ' planned_ratio applies the same bounds and the same exception for a loading context as
        ' benchmark.
        If value > Main.MaxValuePrecisionScale(12, 2) Then
          If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
            value = Main.MaxValuePrecisionScale(12, 2)
          End If
        End If
        If value < Main.MinValuePrecisionScale(12, 2) Then
          If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
            value = Main.MinValuePrecisionScale(12, 2)
          End If
        End If

        value = Me.PropertyModify("planned_ratio", value)

        If Not Me._planned_ratio = value Then changed = True
        If changed Then
          Me._planned_ratio = value
          Me.PropertyHasChanged("planned_ratio")
        End If
      End Set
    End Property

    <DataMember()> _
    Public Overridable Property nota() As String
      Get
        Return _nota
      End Get
      Set(ByVal value As String)
        Dim changed As Boolean = False
        If Not value Is Nothing AndAlso value.Length > 350 Then
          value = value.Substring(0, 350)
          changed = True
        End If

        value = Me.PropertyModify("nota", value)

        If value Is Nothing Then
          If Not Me._nota Is Nothing Then changed = True
        ElseIf Not value.Equals(Me._nota) Then
          changed = True
        End If
        If changed Then
          Me._nota = value
          Me.PropertyHasChanged("nota")
        End If
      End Set
    End Property


    ''' <summary>
    ''' Lists every column with the type its field holds; industry is listed as nullable Int16, and
    ''' the decimal fields as Decimal.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim dict As New Dictionary(Of String, Type)(9)
      dict("ratio_no") = GetType(Integer)
      dict("ratio_code") = GetType(String)
      dict("description") = GetType(String)
      dict("expr") = GetType(String)
      dict("industry") = GetType(System.Nullable(Of Int16))
      dict("benchmark") = GetType(Decimal)
      dict("classification") = GetType(String)
      dict("planned_ratio") = GetType(Decimal)
      dict("nota") = GetType(String)

      Return dict
    End Function
    ''' <summary>
    ''' Shadows rather than overrides, so which version runs depends on the type the call is made
    ''' through; this one passes this class's _Fields map.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes straight into the backing fields, so trimming, clamping, PropertyModify and change
    ''' events are all skipped. Strings longer than their setter limit are therefore stored whole.
    ''' Keys missing from dict leave their field untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim v As Object = Nothing

      If dict.TryGetValue("ratio_no", v) Then
        If v Is DBNull.Value Then
          Me._ratio_no = 0
        Else
          Me._ratio_no = CType(v, Integer)
        End If
      End If

      If dict.TryGetValue("ratio_code", v) Then
        If v Is DBNull.Value Then
          Me._ratio_code = Nothing
        Else
          Me._ratio_code = CType(v, String)
        End If
      End If

      If dict.TryGetValue("description", v) Then
        If v Is DBNull.Value Then
          Me._description = Nothing
        Else
          Me._description = CType(v, String)
        End If
      End If

      If dict.TryGetValue("expr", v) Then
        If v Is DBNull.Value Then
          Me._expr = Nothing
        Else
          Me._expr = CType(v, String)
        End If
      End If

      If dict.TryGetValue("industry", v) Then
        If v Is DBNull.Value Then
          Me._industry = Nothing
        Else
          ' v is converted implicitly to Nullable(Of Int16) on assignment.
          Me._industry = v
        End If
      End If

      If dict.TryGetValue("benchmark", v) Then
        If v Is DBNull.Value Then
          ' Assigning Nothing to a Decimal yields 0, so a DBNull benchmark or planned_ratio reads
          ' back as 0.
          Me._benchmark = Nothing
        Else
          Me._benchmark = CType(v, Decimal)
        End If
      End If

      If dict.TryGetValue("classification", v) Then
        If v Is DBNull.Value Then
          Me._classification = Nothing
        Else
          Me._classification = CType(v, String)
        End If
      End If

      If dict.TryGetValue("planned_ratio", v) Then
        If v Is DBNull.Value Then
          Me._planned_ratio = Nothing
        Else
          Me._planned_ratio = CType(v, Decimal)
        End If
      End If

      If dict.TryGetValue("nota", v) Then
        If v Is DBNull.Value Then
          Me._nota = Nothing
        Else
          Me._nota = CType(v, String)
        End If
      End If

    End Sub

    ''' <summary>
    ''' Emits all nine backing fields as stored; an industry with no value is boxed as Nothing
    ''' rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim dict As New Dictionary(Of String, Object)(9)

      dict("ratio_no") = Me._ratio_no
      dict("ratio_code") = Me._ratio_code
      dict("description") = Me._description
      dict("expr") = Me._expr
      dict("industry") = Me._industry
      dict("benchmark") = Me._benchmark
      dict("classification") = Me._classification
      dict("planned_ratio") = Me._planned_ratio
      dict("nota") = Me._nota

      Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals; a column absent from it is skipped. Text
    ''' columns are read with GetString and are not trimmed to the setter limits.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
      Dim idx As Integer = 0
      If colidx.TryGetValue("ratio_no", idx) Then
        If reader.IsDBNull(idx) Then
          Me._ratio_no = 0
        Else
          Me._ratio_no = reader.GetInt32(idx)
        End If
      End If

      If colidx.TryGetValue("ratio_code", idx) Then
        If reader.IsDBNull(idx) Then
          Me._ratio_code = Nothing
        Else
          Me._ratio_code = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("description", idx) Then
        If reader.IsDBNull(idx) Then
          Me._description = Nothing
        Else
          Me._description = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("expr", idx) Then
        If reader.IsDBNull(idx) Then
          Me._expr = Nothing
        Else
          Me._expr = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("industry", idx) Then
        If reader.IsDBNull(idx) Then
          Me._industry = Nothing
        Else
          ' GetValue returns the provider's own boxed type for the column, which is then converted
          ' to Nullable(Of Int16); the other columns use typed getters.
          Me._industry = reader.GetValue(idx)
        End If
      End If
      If colidx.TryGetValue("benchmark", idx) Then
        If reader.IsDBNull(idx) Then
          Me._benchmark = Nothing
        Else
          ' Only the upper bound is applied here, through Math.Min, and no event is raised;
          ' planned_ratio is read the same way.
          Me._benchmark = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
        End If
      End If
      If colidx.TryGetValue("classification", idx) Then
        If reader.IsDBNull(idx) Then
          Me._classification = Nothing
        Else
          Me._classification = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("planned_ratio", idx) Then
        If reader.IsDBNull(idx) Then
          Me._planned_ratio = Nothing
        Else
          Me._planned_ratio = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
        End If
      End If
      If colidx.TryGetValue("nota", idx) Then
        If reader.IsDBNull(idx) Then
          Me._nota = Nothing
        Else
          ' As with the other text columns, the stored note keeps its full length here even past
          ' the 350-character setter limit.
          Me._nota = reader.GetString(idx)
        End If
      End If
    End Sub
  End Class
End Namespace
