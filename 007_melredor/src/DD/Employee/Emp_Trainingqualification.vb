' Maps one row of the EMP_TRAININGQUALIFICATION table onto typed fields, with qualificationno as
' the primary key. Rows come in through _FromSQLReader, which takes a reader plus a map from
' column name to ordinal, or through _FromDictionary, and they go out through _ToDictionary. All
' three read or write the backing fields directly, so loading raises no change notification. The
' property setters first pass each value through the base class's PropertyModify and cut strings
' to their column widths. They then call PropertyHasChanged only when the value differs or was
' cut. _Fields lists the eight column names and types that _SanitizeDictionary hands to the base
' sanitizer.
Namespace DD.Employee
<System.Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Emp_Trainingqualification
	Inherits DDbase


	<System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
	        Return "EMP_TRAININGQUALIFICATION"
        End Get
    End Property

	''' <summary>
	''' Forwards to qualificationno, so setting the key goes through that setter's PropertyModify
	''' and change notification. The Object value is converted to Integer at run time, so a value
	''' that cannot be converted throws an exception there.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> Public Overrides Property __primarykey() As Object
		Get
			Return qualificationno
		End Get
		Set(value As Object)
			qualificationno = value
		End Set
	End Property

    ''' <summary>
    ''' Must match the "qualificationno" key used in _Fields, _ToDictionary and the reader and
    ''' dictionary lookups below.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "qualificationno"
        End Get
    End Property

	''' <summary>
	''' Gives the key as plain decimal text, for example 42 gives "42".
	''' </summary>
	Public ReadOnly Property qualificationno_NiceID() As String
		Get
			Return qualificationno.ToString()
		End Get
	End Property

	Private _qualificationno As Integer
	<System.Runtime.Serialization.DataMember()> Public Overridable Property qualificationno() As Integer
		Get
			Return _qualificationno
		End Get
		Set(value As Integer)
			Dim result As Boolean = False
			' The value returned by PropertyModify replaces the incoming one before the
			' comparison, so the equality test and the stored value both use whatever the base
			' class returns.
			value = MyBase.PropertyModify("qualificationno", value)
			If Not _qualificationno = value Then result = True
			If result Then
				_qualificationno = value
				PropertyHasChanged("qualificationno")
			End If
		End Set
	End Property

	Private _branchno As Integer
	<System.Runtime.Serialization.DataMember()> Public Overridable Property branchno() As Integer
		Get
			Return _branchno
		End Get
		Set(value As Integer)
			Dim result As Boolean = False
			value = MyBase.PropertyModify("branchno", value)
			If Not _branchno = value Then result = True
			If result Then
				_branchno = value
				PropertyHasChanged("branchno")
			End If
		End Set
	End Property

	Private _description As String
	<System.Runtime.Serialization.DataMember()> Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(value As String)
			Dim result As Boolean = False
			' Text over 80 characters is cut to its first 80 and result is forced True. A cut
			' value therefore raises PropertyHasChanged even when the cut text equals the stored
			' text, for example when 81 characters are set over the same first 80.
			If Not value Is Nothing AndAlso value.Length > 80 Then
				value = value.Substring(0, 80)
				result = True
			End If
			value = MyBase.PropertyModify("description", value)
			' Nothing over Nothing counts as no change. Otherwise String.Equals compares
			' ordinally, so "abc" over "ABC" counts as a change.
			If value Is Nothing Then
				If Not _description Is Nothing Then result = True
			Else
				If Not value.Equals(_description) Then result = True
			End If
			If result Then
				_description = value
				PropertyHasChanged("description")
			End If
		End Set
	End Property

	Private _editdate As Nullable(Of Date)
	<System.Runtime.Serialization.DataMember()> Public Overridable Property editdate() As Nullable(Of Date)
		Get
			Return _editdate
		End Get
		Set(value As Nullable(Of Date))
			Dim result As Boolean = False
			value = MyBase.PropertyModify("editdate", value)
			' An empty value counts as a change only if a date was stored. Two dates that differ
			' by a single tick also count as a change.
			If Not value.HasValue Then
				If _editdate.HasValue Then result = True
			Else
				If Not value.Equals(_editdate) Then result = True
			End If
			If result Then
				_editdate = value
				PropertyHasChanged("editdate")
			End If
		End Set
	End Property

	Private _nota As String
	<System.Runtime.Serialization.DataMember()> Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(value As String)
			Dim result As Boolean = False
			' Same rule as description, but with a 255-character limit.
			If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				result = True
			End If
			value = MyBase.PropertyModify("nota", value)
			If value Is Nothing Then
				If Not _nota Is Nothing Then result = True
			Else
				If Not value.Equals(_nota) Then result = True
			End If
			If result Then
				_nota = value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property

	Private _serverno As Integer
	<System.Runtime.Serialization.DataMember()> Public Overridable Property serverno() As Integer
		Get
			Return _serverno
		End Get
		Set(value As Integer)
			Dim result As Boolean = False
			value = MyBase.PropertyModify("serverno", value)
			If Not _serverno = value Then result = True
			If result Then
				_serverno = value
				PropertyHasChanged("serverno")
			End If
		End Set
	End Property

	Private _trainingref As String
	<System.Runtime.Serialization.DataMember()> Public Overridable Property trainingref() As String
		Get
			Return _trainingref
		End Get
		Set(value As String)
			Dim result As Boolean = False
			' Same rule, with a 50-character limit.
			If Not value Is Nothing AndAlso value.Length > 50 Then
				value = value.Substring(0, 50)
				result = True
			End If
			value = MyBase.PropertyModify("trainingref", value)
			If value Is Nothing Then
				If Not _trainingref Is Nothing Then result = True
			Else
				If Not value.Equals(_trainingref) Then result = True
			End If
			If result Then
				_trainingref = value
				PropertyHasChanged("trainingref")
			End If
		End Set
	End Property

	Private _useredit As Integer
	<System.Runtime.Serialization.DataMember()> Public Overridable Property useredit() As Integer
		Get
			Return _useredit
		End Get
		Set(value As Integer)
			Dim result As Boolean = False
			value = MyBase.PropertyModify("useredit", value)
			If Not _useredit = value Then result = True
			If result Then
				_useredit = value
				PropertyHasChanged("useredit")
			End If
		End Set
	End Property

    ''' <summary>
    ''' Builds a new map on each call, sized for its eight entries. The names must match those used
    ''' by the load and save methods, or sanitizing will not line up with the fields.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        dim result = new Dictionary(Of String, System.Type)(8)

		result.Add("qualificationno", GetType(Integer))
		result.Add("branchno", GetType(Integer))
		result.Add("description", GetType(String))
		result.Add("editdate", GetType(Nullable(Of Date)))
		result.Add("nota", GetType(String))
		result.Add("serverno", GetType(Integer))
		result.Add("trainingref", GetType(String))
		result.Add("useredit", GetType(Integer))

        return result
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Passes this class's name-to-type map, so the base routine works against these eight
        ' columns.
        return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = false)
        ' Without sanitize, the dictionary is used as given. Each value is then converted
        ' implicitly on assignment, so a value of an unsuitable type throws an exception partway
        ' through loading, after the earlier fields are already set.
        if sanitize Then
            dict = _SanitizeDictionary(dict)
        End If

        dim v as Object = Nothing

		' A missing key leaves the field untouched, so a partial dictionary updates only the
		' columns it holds. DBNull becomes Nothing, which is 0 for the Integer fields.
		If dict.TryGetValue("qualificationno", v) Then
			If v Is DBNull.Value Then
				_qualificationno = Nothing
			Else
				_qualificationno = v
			End If
		End If

		If dict.TryGetValue("branchno", v) Then
			If v Is DBNull.Value Then
				_branchno = Nothing
			Else
				_branchno = v
			End If
		End If

		If dict.TryGetValue("description", v) Then
			If v Is DBNull.Value Then
				_description = Nothing
			Else
				_description = v
			End If
		End If

		If dict.TryGetValue("editdate", v) Then
			If v Is DBNull.Value Then
				' Here Nothing yields an editdate with no value, not a default date.
				_editdate = Nothing
			Else
				_editdate = v
			End If
		End If

		If dict.TryGetValue("nota", v) Then
			If v Is DBNull.Value Then
				_nota = Nothing
			Else
				_nota = v
			End If
		End If

		If dict.TryGetValue("serverno", v) Then
			If v Is DBNull.Value Then
				_serverno = Nothing
			Else
				_serverno = v
			End If
		End If

		If dict.TryGetValue("trainingref", v) Then
			If v Is DBNull.Value Then
				_trainingref = Nothing
			Else
				_trainingref = v
			End If
		End If

		If dict.TryGetValue("useredit", v) Then
			If v Is DBNull.Value Then
				_useredit = Nothing
			Else
				_useredit = v
			End If
		End If
	End Sub

	''' <summary>
	''' Emits all eight fields exactly as stored, with Integers boxed. Null strings and an empty
	''' editdate come out as Nothing, not DBNull, and feeding the result back to _FromDictionary
	''' restores the same values.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String,Object)
		dim result = new Dictionary(Of String,Object)(8)

		result.Add("qualificationno", _qualificationno)
		result.Add("branchno", _branchno)
		result.Add("description", _description)
		result.Add("editdate", _editdate)
		result.Add("nota", _nota)
		result.Add("serverno", _serverno)
		result.Add("trainingref", _trainingref)
		result.Add("useredit", _useredit)

		Return result
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals, for example {"qualificationno": 0}. A column
	''' absent from the map is skipped and its field keeps its current value.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.data.IDataReader, colidx as Dictionary(Of String, Integer))
		dim idx as Integer = 0
		
		If colidx.TryGetValue("qualificationno", idx) Then
			' The null check comes before the typed read, so a NULL column becomes Nothing, which
			' is 0 here. GetInt32 expects the column's data to be a 32-bit integer.
			If reader.IsDBNull(idx) Then
				_qualificationno = Nothing
			Else
				_qualificationno = reader.GetInt32(idx)
			End If
		End If

		If colidx.TryGetValue("branchno", idx) Then
			If reader.IsDBNull(idx) Then
				_branchno = Nothing
			Else
				_branchno = reader.GetInt32(idx)
			End If
		End If

		If colidx.TryGetValue("description", idx) Then
			If reader.IsDBNull(idx) Then
				_description = Nothing
			Else
				_description = reader.GetString(idx)
			End If
		End If

		If colidx.TryGetValue("editdate", idx) Then
			If reader.IsDBNull(idx) Then
				_editdate = Nothing
			Else
				' A non-null column fills the nullable field with the reader's DateTime, and a
				' NULL column leaves it without a value.
				_editdate = reader.GetDateTime(idx)
			End If
		End If

		If colidx.TryGetValue("nota", idx) Then
			If reader.IsDBNull(idx) Then
				_nota = Nothing
			Else
				_nota = reader.GetString(idx)
			End If
		End If

		If colidx.TryGetValue("serverno", idx) Then
			If reader.IsDBNull(idx) Then
				_serverno = Nothing
			Else
				_serverno = reader.GetInt32(idx)
			End If
		End If

		If colidx.TryGetValue("trainingref", idx) Then
			If reader.IsDBNull(idx) Then
				_trainingref = Nothing
			Else
				_trainingref = reader.GetString(idx)
			End If
		End If

		If colidx.TryGetValue("useredit", idx) Then
			If reader.IsDBNull(idx) Then
				_useredit = Nothing
			Else
				_useredit = reader.GetInt32(idx)
			End If
		End If
	End Sub
End Class
End Namespace
