' Maps rows of the EMP_PAY_FREQUENCY table onto an object keyed by the integer pay_frequencyno,
' with two text fields. The setters cut text to column length, run PropertyModify and call
' PropertyHasChanged only when something changed. _FromDictionary and _FromSQLReader write the
' backing fields directly and skip those steps. _Fields lists the three fields with their types
' for sanitizing, and _ToDictionary returns the raw fields under the same keys.
Imports System.Runtime.Serialization

Namespace DD.Employee

    <Serializable(), DataContract()> _
    Public Class Emp_Pay_Frequency : Inherits DDbase
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "EMP_PAY_FREQUENCY"
            End Get
        End Property

        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return pay_frequencyno
            End Get
            Set(ByVal value As Object)
                ' Assigning through pay_frequencyno converts the Object to Integer and keeps the
                ' setter's PropertyModify call and change check.
                pay_frequencyno = value
            End Set
        End Property
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "pay_frequencyno"
            End Get
        End Property
        Public ReadOnly Property pay_frequencyno_NiceID() As String
            Get
                Return Me.pay_frequencyno.ToString()
            End Get
        End Property

        Private _pay_frequencyno As Integer
        <DataMember()> _
        Public Overridable Property pay_frequencyno() As Integer
            Get
                Return _pay_frequencyno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                value = PropertyModify("pay_frequencyno", value)
                ' Only a differing value is stored and reported; assigning the current number
                ' again has no effect.
                If _pay_frequencyno <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _pay_frequencyno = value
                    PropertyHasChanged("pay_frequencyno")
                End If
            End Set
        End Property
        Private _frequency As String
        <DataMember()> _
        Public Overridable Property frequency() As String
            Get
                Return _frequency
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                If Not value Is Nothing Then
                    ' Text over 30 characters keeps only its first 30; for example, a 45-character
                    ' value becomes 30. The cut itself marks a change, so PropertyHasChanged fires
                    ' even if the result equals the stored text.
                    If value.Length > 30 Then
                        value = value.Substring(0, 30) : hasChanged = True
                    End If
                End If
                value = PropertyModify("frequency", value)
                If value Is Nothing Then
                    If Not _frequency Is Nothing Then hasChanged = True
                Else
                    ' Equals compares ordinally and case-sensitively; a null value counts as a
                    ' change only when text is currently stored.
                    If Not value.Equals(_frequency) Then hasChanged = True
                End If
                If hasChanged Then
                    _frequency = value
                    PropertyHasChanged("frequency")
                End If
            End Set
        End Property
        Private _nota As String
        <DataMember()> _
        Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                If Not value Is Nothing Then
                    ' Same rule as frequency, with a 150-character limit.
                    If value.Length > 150 Then
                        value = value.Substring(0, 150) : hasChanged = True
                    End If
                End If
                value = PropertyModify("nota", value)
                If value Is Nothing Then
                    If Not _nota Is Nothing Then hasChanged = True
                Else
                    If Not value.Equals(_nota) Then hasChanged = True
                End If
                If hasChanged Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gives each persisted field's .NET type under the keys the dictionary and reader methods
        ''' use; the map is rebuilt on each call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim _dict As New Dictionary(Of String, Type)(3)
            _dict.Add("pay_frequencyno", GetType(Integer))
            _dict.Add("frequency", GetType(String))
            _dict.Add("nota", GetType(String))
            Return _dict
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields, dict)
        End Function
        ''' <summary>
        ''' Missing keys leave fields unchanged, and DBNull resets a field to 0 or Nothing. The 30-
        ''' and 150-character limits, PropertyModify and PropertyHasChanged are not applied to
        ''' values loaded this way.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            If dict.TryGetValue("pay_frequencyno", o) Then
                If o Is DBNull.Value Then
                    _pay_frequencyno = Nothing
                Else
                    _pay_frequencyno = o
                End If
            End If
            If dict.TryGetValue("frequency", o) Then
                If o Is DBNull.Value Then
                    _frequency = Nothing
                Else
                    _frequency = o
                End If
            End If
            If dict.TryGetValue("nota", o) Then
                If o Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = o
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns the fields unchanged; null text stays Nothing rather than DBNull.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim _dict As New Dictionary(Of String, Object)(3)
            _dict.Add("pay_frequencyno", _pay_frequencyno)
            _dict.Add("frequency", _frequency)
            _dict.Add("nota", _nota)
            Return _dict
        End Function
        ''' <summary>
        ''' Reads only the columns present in colidx, by ordinal, straight into the backing fields;
        ''' a column missing from the map leaves its field as it was.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If colidx.TryGetValue("pay_frequencyno", i) Then
                If reader.IsDBNull(i) Then
                    _pay_frequencyno = Nothing
                Else
                    _pay_frequencyno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("frequency", i) Then
                If reader.IsDBNull(i) Then
                    _frequency = Nothing
                Else
                    _frequency = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("nota", i) Then
                If reader.IsDBNull(i) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(i)
                End If
            End If
        End Sub

    End Class

End Namespace
