' Maps one row of C_FORMTABLE_SETTING. Its key, formno, is a nullable integer that also points at
' a C_Formtable row. The formno setter treats 0 as no value, can verify that the referenced form
' exists, and clears the cached Form. Form fills that cache through loadForm, and setForm sets the
' object and key together. The other columns (note, schedule, checked and checked_dt) go through
' PropertyModify, a comparison and PropertyHasChanged, while the dictionary and reader methods
' fill fields directly without notifications.
Namespace DD.Common
<Serializable()>
<Runtime.Serialization.DataContract()>
Public Class C_Formtable_Setting : Inherits DDbase
#Region "Properties"
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_FORMTABLE_SETTING"
        End Get
    End Property
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            ' Returns the boxed nullable key, so a row with no formno yields Nothing.
            Return formno
        End Get
        Set(value As Object)
            ' Assigning through formno means a key set here is subject to the zero-to-Nothing rule
            ' and the existence check in that setter.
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
	''' _formno - FK
	''' </summary>
	''' <remarks></remarks>
	Private _formno As Integer?
    ''' <summary>
    ''' Formatted TEXT ID for display purposes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property formno_NiceID() As String
        Get
            ' An unset key gives Nothing rather than an empty string.
            If Not formno.HasValue Then Return Nothing
            Dim val As Integer? = formno
            Return val.ToString
        End Get
    End Property
    ''' <summary>
    ''' default name of form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property formno() As Integer?
		Get
			Return _formno
		End Get
		Set(ByVal value As Integer?)
            ' Zero counts as no key: setting 0 stores Nothing, so this row then has no primary key
            ' value at all.
            If value = 0 Then value = Nothing
            Dim _boolchanged As Boolean = False
            value = PropertyModify("formno", value)


			If Not value.HasValue Then
				If _formno.HasValue Then _boolchanged = True
			ElseIf Not value.Equals(_formno) Then
				_boolchanged = True
			End If
			If _boolchanged Then
				' The C_Formtable lookup runs only with a context attached, a non-Nothing value,
				' no load in progress and __checkForeignExists set. A failed lookup throws before
				' anything is stored.
				If _ddx IsNot Nothing AndAlso value.HasValue Then If Not _ddx._loading And __checkForeignExists Then If Not _ddx.Exists(Of melredor.Common.C_Formtable)(value) Then Throw New DatabaseNotFoundException(String.Format("C_FORMTABLE #{0} Does Not Exist In Database [C_Formtable_Setting]", value))
				' Clearing the cached form makes the next Form read load the row for the new key
				' rather than return the previous one.
				_Form = Nothing
				_formno = value
				PropertyHasChanged("formno")
			End If
		End Set
	End Property
	''' <summary>
	''' _Form - FK
	''' </summary>
	''' <remarks></remarks>
	Private _Form As melredor.Common.C_Formtable = Nothing
    ''' <summary>
    ''' C_FORMTABLE
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore>
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overridable ReadOnly Property Form As melredor.Common.C_Formtable
        Get
            If Not _formno.HasValue Then Return Nothing ' no FK
            ' Without a cached form, the getter calls loadForm under __AutoLoad and throws
            ' otherwise. Under autoload with no context, loadForm returns without loading, so this
            ' returns Nothing even for a set key.
            If _Form Is Nothing Then
                If Me.__AutoLoad Then
                    Call loadForm()
                Else
                    Throw New Exception("Attempted to access Form before calling loadForm [C_FORMTABLE]")
                End If
            End If
            Return _Form
        End Get
    End Property

#End Region

#Region "LoadFK"
    ''' <summary>
    ''' True if C_Formtable is Loaded
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isloadedForm() As Boolean
        If _Form Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Unload C_Formtable
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub unloadForm()
        _Form = Nothing
    End Sub
    ''' <summary>
    ''' Load C_Formtable [_ddx]
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub loadForm(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            ' A missing context is tolerated only under __AutoLoad, where the call simply leaves
            ' the cache as it was.
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadForm")
        End If
		If Not _formno.HasValue Then
            ' RELARE THE OBJECT
            _Form = Nothing
        Else
            If Not _Form Is Nothing Then
				' An already loaded form whose key equals formno is kept unless reload is True;
				' otherwise the form is fetched again.
				If Not reload Then If Not _Form Is Nothing AndAlso Not _Form.__primarykey <> _formno Then Exit Sub
			End If
			If cached Then
                ' cached picks the context's LoadCached over Load for the same key.
                _Form = _ddx.LoadCached(Of melredor.Common.C_Formtable)(_formno)
            Else
                _Form = _ddx.Load(Of melredor.Common.C_Formtable)(_formno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Set C_Formtable to Class without saving
    ''' </summary>
    ''' <param name="ob">C_Formtable Class</param>
    ''' <remarks></remarks>
    Public Sub setForm(ob As melredor.Common.C_Formtable)
        ' setForm writes _formno directly, bypassing the PropertyModify call, the zero rule and
        ' the existence check that the formno setter applies.
        Dim _boolchanged As Boolean
        If Me.isloadedForm Then
            _boolchanged = (Not (Me.Form Is ob))
        Else
            _boolchanged = True
        End If
		_Form = ob
		If ob Is Nothing Then
			_formno = Nothing
		ElseIf _formno.HasValue AndAlso _formno = ob.__primarykey Then
			_boolchanged = False
		Else
			' A new form whose key is Nothing converts to 0 here, a value the formno setter would
			' have turned into Nothing.
			_formno = Convert.ToInt32(ob.__primarykey)
			_boolchanged = True
		End If
		If _boolchanged Then
			PropertyHasChanged("formno")
		End If
	End Sub
#End Region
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
			If value IsNot Nothing Then
				' Text over 255 characters is cut to its first 255, and the cut alone marks a
				' change.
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
    ' schedule
	''' <summary>
	''' _schedule
	''' </summary>
	''' <remarks></remarks>
	Private _schedule As String
	''' <summary>
	''' Schedule
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Runtime.Serialization.DataMember()>
	Public Overridable Property schedule() As String
		Get
			Return _schedule
		End Get
		Set(ByVal value As String)
			Dim _boolchanged As Boolean = False
			If value IsNot Nothing Then
				' schedule is limited to 10 characters. A 12-character value keeps its first 10
				' and always notifies, even when those 10 equal the stored text.
				If value.Length > 10 Then
					value = value.Substring(0, 10)
					_boolchanged = True
				End If
			End If
			value = PropertyModify("schedule", value)
			If value Is Nothing Then
				If _schedule IsNot Nothing Then _boolchanged = True
			ElseIf Not value.Equals(_schedule) Then
				_boolchanged = True
			End If
			If _boolchanged Then
				_schedule = value
				PropertyHasChanged("schedule")
			End If
		End Set
	End Property
    ' checked
	''' <summary>
	''' _checked
	''' </summary>
	''' <remarks></remarks>
	Private _checked As Boolean
	''' <summary>
	''' 
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Runtime.Serialization.DataMember()>
	Public Overridable Property checked() As Boolean
		Get
			Return _checked
		End Get
		Set(ByVal value As Boolean)
			Dim _boolchanged As Boolean = False
            value = PropertyModify("checked", value)


            ' checked is compared after PropertyModify and notifies only when its value flips.
            If _checked <> value Then _boolchanged = True
			If _boolchanged Then
				_checked = value
				PropertyHasChanged("checked")
			End If
		End Set
	End Property
    ' checked_dt
	''' <summary>
	''' _checked_dt
	''' </summary>
	''' <remarks></remarks>
	Private _checked_dt As Date?
	''' <summary>
	''' 
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Runtime.Serialization.DataMember()>
	Public Overridable Property checked_dt() As Date?
		Get
			Return _checked_dt
		End Get
		Set(ByVal value As Date?)
			Dim _boolchanged As Boolean = False
            value = PropertyModify("checked_dt", value)


			' Nothing and a date count as different. Two dates compare through Equals on the full
			' value, time of day included.
			If Not value.HasValue Then
				If _checked_dt.HasValue Then _boolchanged = True
			ElseIf Not value.Equals(_checked_dt) Then
				_boolchanged = True
			End If
			If _boolchanged Then
				_checked_dt = value
				PropertyHasChanged("checked_dt")
			End If
		End Set
	End Property

    ''' <summary>
    ''' Names and types for SanitizeDictionary; Form is listed with the key's type, Integer?,
    ''' alongside the five columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(5)
        dict.Add("formno", GetType(Integer?))
        dict.Add("Form", GetType(Integer?))
        dict.Add("note", GetType(String))
        dict.Add("schedule", GetType(String))
        dict.Add("checked", GetType(Boolean))
        dict.Add("checked_dt", GetType(Date?))
        Return dict
    End Function
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        ' Fields are written directly, so no zero-to-Nothing rule, existence check or notification
        ' applies; a formno of 0 from a dictionary stays 0.
        If dict.TryGetValue("formno", o) Then
            If o Is DBNull.Value Then
                _formno = DirectCast(Nothing, Integer?)
            Else
                _formno = o
            End If
        End If
        If dict.TryGetValue("note", o) Then
            If o Is DBNull.Value Then
                _note = DirectCast(Nothing, String)
            Else
                _note = o
            End If
        End If
        If dict.TryGetValue("schedule", o) Then
            If o Is DBNull.Value Then
                _schedule = DirectCast(Nothing, String)
            Else
                _schedule = o
            End If
        End If
        If dict.TryGetValue("checked", o) Then
            If o Is DBNull.Value Then
                ' DBNull gives False for checked and Nothing for the other columns. Missing keys
                ' leave their fields unchanged.
                _checked = DirectCast(Nothing, Boolean)
            Else
                _checked = o
            End If
        End If
        If dict.TryGetValue("checked_dt", o) Then
            If o Is DBNull.Value Then
                _checked_dt = DirectCast(Nothing, Date?)
            Else
                _checked_dt = o
            End If
        End If
    End Sub
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Only the five columns are written; the cached Form object is not included.
        Dim dict As New Dictionary(Of String, Object)(5)
        dict.Add("formno", _formno)
        dict.Add("note", _note)
        dict.Add("schedule", _schedule)
        dict.Add("checked", _checked)
        dict.Add("checked_dt", _checked_dt)
        Return dict
    End Function
#Region "SQLProcedures"
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        ' Each column is read only if colidx holds its ordinal, so partial result sets fill just
        ' those fields.
        If colidx.TryGetValue("formno", i) Then
            If reader.IsDBNull(i) Then
                _formno = DirectCast(Nothing, Integer?)
            Else
                _formno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("note", i) Then
            If reader.IsDBNull(i) Then
                _note = DirectCast(Nothing, String)
            Else
                _note = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("schedule", i) Then
            If reader.IsDBNull(i) Then
                _schedule = DirectCast(Nothing, String)
            Else
                _schedule = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("checked", i) Then
            If reader.IsDBNull(i) Then
                _checked = DirectCast(Nothing, Boolean)
            Else
                ' GetBoolean and GetDateTime expect boolean and date/time columns; NULL is handled
                ' before them by IsDBNull.
                _checked = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("checked_dt", i) Then
            If reader.IsDBNull(i) Then
                _checked_dt = DirectCast(Nothing, Date?)
            Else
                _checked_dt = reader.GetDateTime(i)
            End If
        End If
	End Sub
#End Region
End Class
End Namespace
