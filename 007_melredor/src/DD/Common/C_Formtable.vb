' Maps one row of the C_FORMTABLE table onto an object holding an integer key, formno, and four
' text columns: formname, grouip, help_topic and note. Each text setter clips its value to 255
' characters, passes it through PropertyModify and calls PropertyHasChanged only when the stored
' value would change or the text was clipped. _FromDictionary and _FromSQLReader write the backing
' fields directly without notifications. _ToDictionary returns the five columns under the same
' names that _FromDictionary reads, so its output can be fed back in.
Namespace DD.Common
<Serializable()>
<Runtime.Serialization.DataContract()>
Public Class C_Formtable : Inherits DDbase
#Region "Properties"
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_FORMTABLE"
        End Get
    End Property
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return formno
        End Get
        Set(value As Object)
            ' Goes through the formno setter, so a key assigned here is change-tracked; the Object
            ' value is converted to Integer implicitly.
            formno = value
        End Set
    End Property
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "formno"
        End Get
    End Property

    ' formno
	''' <summary>
	''' _formno
	''' </summary>
	''' <remarks></remarks>
	Private _formno As Integer
    ''' <summary>
    ''' Formatted TEXT ID for display purposes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Public ReadOnly Property formno_NiceID() As String
		Get
			Return formno.ToString
		End Get
	End Property
	''' <summary>
	''' default name of form
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Runtime.Serialization.DataMember()>
	Public Overridable Property formno() As Integer
		Get
			Return _formno
		End Get
		Set(ByVal value As Integer)
			Dim _boolchanged As Boolean = False
            ' Only the value returned by PropertyModify is compared with the current key; an equal
            ' key leaves the field alone and raises no notification.
            value = PropertyModify("formno", value)


            If _formno <> value Then _boolchanged = True
			If _boolchanged Then
				_formno = value
				PropertyHasChanged("formno")
			End If
		End Set
	End Property
    ' formname
	''' <summary>
	''' _formname
	''' </summary>
	''' <remarks></remarks>
	Private _formname As String
	''' <summary>
	''' name presented on screen
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Runtime.Serialization.DataMember()>
	Public Overridable Property formname() As String
		Get
			Return _formname
		End Get
		Set(ByVal value As String)
			Dim _boolchanged As Boolean = False
			If value IsNot Nothing Then
				' Text longer than 255 characters is cut to its first 255, and the cut alone marks
				' a change even when the clipped text equals what is stored. Setting the same
				' 300-character string twice therefore notifies both times.
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					_boolchanged = True
				End If
			End If
			' PropertyModify runs after clipping, so its result is stored without another length
			' check.
			value = PropertyModify("formname", value)
			If value Is Nothing Then
				If _formname IsNot Nothing Then _boolchanged = True
			ElseIf Not value.Equals(_formname) Then
				_boolchanged = True
			End If
			If _boolchanged Then
				_formname = value
				PropertyHasChanged("formname")
			End If
		End Set
	End Property
    ' grouip
	''' <summary>
	''' _grouip
	''' </summary>
	''' <remarks></remarks>
	Private _grouip As String
	''' <summary>
	''' name of file to bring up
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Runtime.Serialization.DataMember()>
	Public Overridable Property grouip() As String
		Get
			Return _grouip
		End Get
		Set(ByVal value As String)
			Dim _boolchanged As Boolean = False
			' grouip follows the same order as formname: clip to 255 characters, then
			' PropertyModify, then an ordinal comparison against the stored text.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					_boolchanged = True
				End If
			End If
			value = PropertyModify("grouip", value)
			If value Is Nothing Then
				If _grouip IsNot Nothing Then _boolchanged = True
			ElseIf Not value.Equals(_grouip) Then
				_boolchanged = True
			End If
			If _boolchanged Then
				_grouip = value
				PropertyHasChanged("grouip")
			End If
		End Set
	End Property
    ' help_topic
	''' <summary>
	''' _help_topic
	''' </summary>
	''' <remarks></remarks>
	Private _help_topic As String
	''' <summary>
	''' encyclopedia number
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Runtime.Serialization.DataMember()>
	Public Overridable Property help_topic() As String
		Get
			Return _help_topic
		End Get
		Set(ByVal value As String)
			Dim _boolchanged As Boolean = False
			' help_topic is held as a String, so any text up to 255 characters is kept and no
			' numeric check is made.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					_boolchanged = True
				End If
			End If
			value = PropertyModify("help_topic", value)
			If value Is Nothing Then
				If _help_topic IsNot Nothing Then _boolchanged = True
			ElseIf Not value.Equals(_help_topic) Then
				_boolchanged = True
			End If
			If _boolchanged Then
				_help_topic = value
				PropertyHasChanged("help_topic")
			End If
		End Set
	End Property
    ' note
	''' <summary>
	''' _note
	''' </summary>
	''' <remarks></remarks>
	Private _note As String
	''' <summary>
	''' 
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Runtime.Serialization.DataMember()>
	Public Overridable Property note() As String
		Get
			Return _note
		End Get
		Set(ByVal value As String)
			Dim _boolchanged As Boolean = False
			' note keeps the same 255-character limit. C_Formtable_Setting's own note applies the
			' same cut.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					_boolchanged = True
				End If
			End If
			value = PropertyModify("note", value)
			If value Is Nothing Then
				If _note IsNot Nothing Then _boolchanged = True
			ElseIf Not value.Equals(_note) Then
				_boolchanged = True
			End If
			If _boolchanged Then
				_note = value
				PropertyHasChanged("note")
			End If
		End Set
	End Property
#End Region

    ''' <summary>
    ''' Gives SanitizeDictionary the five accepted keys and their types. This class has no
    ''' navigation property, so only column names appear.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(5)
        dict.Add("formno", GetType(Integer))
        dict.Add("formname", GetType(String))
        dict.Add("grouip", GetType(String))
        dict.Add("help_topic", GetType(String))
        dict.Add("note", GetType(String))
        Return dict
    End Function
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        ' Each key that is present overwrites its field directly, skipping clipping,
        ' PropertyModify and notifications. DBNull sets formno to 0 and a text field to Nothing,
        ' and absent keys leave their fields unchanged.
        If dict.TryGetValue("formno", o) Then
            If o Is DBNull.Value Then
                _formno = DirectCast(Nothing, Integer)
            Else
                _formno = o
            End If
        End If
        If dict.TryGetValue("formname", o) Then
            If o Is DBNull.Value Then
                _formname = DirectCast(Nothing, String)
            Else
                ' Text from a dictionary is stored as given, so it can exceed the 255 characters
                ' the setter allows.
                _formname = o
            End If
        End If
        If dict.TryGetValue("grouip", o) Then
            If o Is DBNull.Value Then
                _grouip = DirectCast(Nothing, String)
            Else
                _grouip = o
            End If
        End If
        If dict.TryGetValue("help_topic", o) Then
            If o Is DBNull.Value Then
                _help_topic = DirectCast(Nothing, String)
            Else
                _help_topic = o
            End If
        End If
        If dict.TryGetValue("note", o) Then
            If o Is DBNull.Value Then
                _note = DirectCast(Nothing, String)
            Else
                _note = o
            End If
        End If
    End Sub
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Writes every column, including text fields that are Nothing, so the result always holds
        ' all five keys.
        Dim dict As New Dictionary(Of String, Object)(5)
        dict.Add("formno", _formno)
        dict.Add("formname", _formname)
        dict.Add("grouip", _grouip)
        dict.Add("help_topic", _help_topic)
        dict.Add("note", _note)
        Return dict
    End Function
#Region "SQLProcedures"
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        ' Columns missing from colidx are skipped, so a query selecting only some columns fills
        ' just those fields.
        If colidx.TryGetValue("formno", i) Then
            If reader.IsDBNull(i) Then
                _formno = DirectCast(Nothing, Integer)
            Else
                _formno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("formname", i) Then
            If reader.IsDBNull(i) Then
                _formname = DirectCast(Nothing, String)
            Else
                ' NULL is caught by IsDBNull before GetString is called, so GetString only sees
                ' non-null text.
                _formname = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("grouip", i) Then
            If reader.IsDBNull(i) Then
                _grouip = DirectCast(Nothing, String)
            Else
                _grouip = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("help_topic", i) Then
            If reader.IsDBNull(i) Then
                _help_topic = DirectCast(Nothing, String)
            Else
                _help_topic = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("note", i) Then
            If reader.IsDBNull(i) Then
                _note = DirectCast(Nothing, String)
            Else
                _note = reader.GetString(i)
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
