' Maps one row of the DBMARKACTIONTRN table, keyed by trnno, onto a serializable object built on
' DDbase. Each property setter first passes the incoming value through PropertyModify and keeps
' whatever comes back. It then calls PropertyHasChanged only when that value differs from the
' stored one. _FromDictionary and _FromSQLReader write the backing fields directly, so loaded
' values skip PropertyModify, change notification and the 255-character cut on nota. _ToDictionary
' emits the same ten keys that _Fields declares. Both loaders turn a database null into 0 for
' integers and Nothing for the dates and nota.
Namespace DD.Customer
''' <summary>
''' DataContract serialization is opt-in, so only the DataMember properties travel; the
''' IgnoreDataMember table and key properties and the unmarked trnno_NiceID are left out.
''' </summary>
<Serializable()> <System.Runtime.Serialization.DataContract()> Public Class Dbmarkactiontrn
	Inherits DDbase

    ''' <summary>
    ''' Stays 0 until it is set or loaded, so 0 also stands in for a null key read from the
    ''' database.
    ''' </summary>
    Private _trnno As Integer
    Private _actionno As Integer
    Private _branchno As Integer
    Private _custno As Integer
    ''' <summary>
    ''' The three date fields use Nothing for "no value"; the loaders map DBNull to Nothing, and
    ''' _ToDictionary writes Nothing back rather than DBNull.
    ''' </summary>
    Private _datum As Date?
    Private _editdate As Date?
    Private _followupdate As Date?
    ''' <summary>
    ''' The nota setter keeps this at most 255 characters, but the two loaders store whatever text
    ''' they receive.
    ''' </summary>
    Private _nota As String
    Private _resultno As Integer
    Private _useredit As Integer

    ''' <summary>
    ''' Paired with __pkcolname, this gives the table name and its key column "trnno" as fixed
    ''' strings.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBMARKACTIONTRN"
        End Get
    End Property

    ''' <summary>
    ''' Goes through the trnno property, so setting the key is change-tracked; CType throws
    ''' InvalidCastException for a value such as "abc" that cannot become an Integer.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides Property __primarykey As Object
        Get
            Return trnno
        End Get
        Set(ByVal value As Object)
            trnno = CType(value, Integer)
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "trnno"
        End Get
    End Property

    ''' <summary>
    ''' Plain decimal text of the key, e.g. 42 gives "42".
    ''' </summary>
    Public ReadOnly Property trnno_NiceID As String
        Get
            Return trnno.ToString()
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property trnno() As Integer
		Get
			Return Me._trnno
		End Get
		Set(ByVal value As Integer)
			' Setter pattern shared by every property: the comparison uses the value
			' PropertyModify returns, so setting 5 when 5 is already stored changes nothing and
			' raises no notification.
			Dim m_changed As Boolean = False
            value = CType(PropertyModify("trnno", value), Integer)
			If (Me._trnno <> value) Then
				m_changed = True
			End If
			If m_changed Then
				Me._trnno = value
				PropertyHasChanged("trnno")
			End If
		End Set
	End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property actionno() As Integer
		Get
			Return Me._actionno
		End Get
		Set(ByVal value As Integer)
			Dim m_changed As Boolean = False
            value = CType(PropertyModify("actionno", value), Integer)
			If (Me._actionno <> value) Then
				m_changed = True
			End If
			If m_changed Then
				Me._actionno = value
				PropertyHasChanged("actionno")
			End If
		End Set
	End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property branchno() As Integer
		Get
			Return Me._branchno
		End Get
		Set(ByVal value As Integer)
			Dim m_changed As Boolean = False
            value = CType(PropertyModify("branchno", value), Integer)
			If (Me._branchno <> value) Then
				m_changed = True
			End If
			If m_changed Then
				Me._branchno = value
				PropertyHasChanged("branchno")
			End If
		End Set
	End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property custno() As Integer
		Get
			Return Me._custno
		End Get
		Set(ByVal value As Integer)
			Dim m_changed As Boolean = False
            value = CType(PropertyModify("custno", value), Integer)
			If (Me._custno <> value) Then
				m_changed = True
			End If
			If m_changed Then
				Me._custno = value
				PropertyHasChanged("custno")
			End If
		End Set
	End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property datum() As Date?
		Get
			Return Me._datum
		End Get
		Set(ByVal value As Date?)
			Dim m_changed As Boolean = False
            ' Nullable handling: Nothing over Nothing is no change, Nothing over a date is a
            ' change, and otherwise Equals compares the underlying dates, so an equal date with a
            ' different time part still counts as a change.
            value = CType(PropertyModify("datum", value), Date?)
			If value Is Nothing Then
				If (Me._datum IsNot Nothing) Then
					m_changed = True
				End If
			Else
				If Not value.Equals(Me._datum) Then
					m_changed = True
				End If
			End If
			If m_changed Then
				Me._datum = value
				PropertyHasChanged("datum")
			End If
		End Set
	End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property editdate() As Date?
		Get
			Return Me._editdate
		End Get
		Set(ByVal value As Date?)
			Dim m_changed As Boolean = False
            ' Same nullable comparison as datum; assigning the stored date again raises no
            ' notification.
            value = CType(PropertyModify("editdate", value), Date?)
			If value Is Nothing Then
				If (Me._editdate IsNot Nothing) Then
					m_changed = True
				End If
			Else
				If Not value.Equals(Me._editdate) Then
					m_changed = True
				End If
			End If
			If m_changed Then
				Me._editdate = value
				PropertyHasChanged("editdate")
			End If
		End Set
	End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property followupdate() As Date?
        Get
            Return Me._followupdate
        End Get
        Set(ByVal value As Date?)
            Dim m_changed As Boolean = False
            ' Same nullable comparison as datum, applied to the follow-up date.
            value = CType(PropertyModify("followupdate", value), Date?)
            If value Is Nothing Then
                If (Me._followupdate IsNot Nothing) Then
                    m_changed = True
                End If
            Else
                If Not value.Equals(Me._followupdate) Then
                    m_changed = True
                End If
            End If
            If m_changed Then
                Me._followupdate = value
                PropertyHasChanged("followupdate")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property nota() As String
		Get
			Return Me._nota
		End Get
		Set(ByVal value As String)
			Dim m_changed As Boolean = False
			' Truncation runs before PropertyModify and marks the value changed on its own, so a
			' 300-character string whose first 255 characters equal the stored text still fires
			' PropertyHasChanged.
			If (value IsNot Nothing) Then
				If (value.Length > 255) Then
					value = value.Substring(0, 255)
					m_changed = True
				End If
			End If
            ' String.Equals is ordinal and case-sensitive, so "Call" replacing "call" counts as a
            ' change.
            value = CType(PropertyModify("nota", value), String)
			If value Is Nothing Then
				If (Me._nota IsNot Nothing) Then
					m_changed = True
				End If
			Else
				If Not value.Equals(Me._nota) Then
					m_changed = True
				End If
			End If
			If m_changed Then
				Me._nota = value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property resultno() As Integer
		Get
			Return Me._resultno
		End Get
		Set(ByVal value As Integer)
			Dim m_changed As Boolean = False
            ' Same integer pattern as trnno; the other integer setters differ only in name and
            ' field.
            value = CType(PropertyModify("resultno", value), Integer)
			If (Me._resultno <> value) Then
				m_changed = True
			End If
			If m_changed Then
				Me._resultno = value
				PropertyHasChanged("resultno")
			End If
		End Set
	End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property useredit() As Integer
		Get
			Return Me._useredit
		End Get
		Set(ByVal value As Integer)
			Dim m_changed As Boolean = False
            value = CType(PropertyModify("useredit", value), Integer)
			If (Me._useredit <> value) Then
				m_changed = True
			End If
			If m_changed Then
				Me._useredit = value
				PropertyHasChanged("useredit")
			End If
		End Set
	End Property

#Region "ToDictionary"
    ''' <summary>
    ''' Name-to-type map of the ten columns; its keys must match those read in _FromDictionary and
    ''' written in _ToDictionary, and the capacity 10 matches that count.
    ''' </summary>
    Private Overloads Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(10)
        fields("trnno") = GetType(Integer)
        fields("actionno") = GetType(Integer)
        fields("branchno") = GetType(Integer)
        fields("custno") = GetType(Integer)
        fields("datum") = GetType(Date?)
        fields("editdate") = GetType(Date?)
        fields("followupdate") = GetType(Date?)
        fields("nota") = GetType(String)
        fields("resultno") = GetType(Integer)
        fields("useredit") = GetType(Integer)
        Return fields
    End Function

    ''' <summary>
    ''' Shared helper that hands this class's field map to DDbase.SanitizeDictionary; Overloads
    ''' hides any same-named shared member on the base.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Keys missing from dict leave their fields as they were, and DBNull resets them. Because
    ''' fields are written directly, no PropertyModify, PropertyHasChanged or nota truncation
    ''' happens. With sanitize True the input first passes through _SanitizeDictionary.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' One variable is reused for every lookup; each TryGetValue overwrites it.
        Dim tmp As Object = Nothing
        If dict.TryGetValue("trnno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._trnno = 0
            Else
                ' CType throws when the value cannot be converted to Integer, while a plain
                ' Nothing converts to 0.
                Me._trnno = CType(tmp, Integer)
            End If
        End If
        If dict.TryGetValue("actionno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._actionno = 0
            Else
                Me._actionno = CType(tmp, Integer)
            End If
        End If
        If dict.TryGetValue("branchno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._branchno = 0
            Else
                Me._branchno = CType(tmp, Integer)
            End If
        End If
        If dict.TryGetValue("custno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._custno = 0
            Else
                Me._custno = CType(tmp, Integer)
            End If
        End If
        If dict.TryGetValue("datum", tmp) Then
            If tmp Is DBNull.Value Then
                Me._datum = Nothing
            Else
                ' A Nothing value produced by _ToDictionary converts back to an empty date, so the
                ' dictionary round trip keeps unset dates unset.
                Me._datum = CType(tmp, Date?)
            End If
        End If
        If dict.TryGetValue("editdate", tmp) Then
            If tmp Is DBNull.Value Then
                Me._editdate = Nothing
            Else
                Me._editdate = CType(tmp, Date?)
            End If
        End If
        If dict.TryGetValue("followupdate", tmp) Then
            If tmp Is DBNull.Value Then
                Me._followupdate = Nothing
            Else
                Me._followupdate = CType(tmp, Date?)
            End If
        End If
        If dict.TryGetValue("nota", tmp) Then
            If tmp Is DBNull.Value Then
                Me._nota = Nothing
            Else
                ' Stored as given, even past 255 characters.
                Me._nota = CType(tmp, String)
            End If
        End If
        If dict.TryGetValue("resultno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._resultno = 0
            Else
                Me._resultno = CType(tmp, Integer)
            End If
        End If
        If dict.TryGetValue("useredit", tmp) Then
            If tmp Is DBNull.Value Then
                Me._useredit = 0
            Else
                Me._useredit = CType(tmp, Integer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a fresh dictionary of the backing fields, so it reflects loaded values exactly.
    ''' Unset dates and nota appear as Nothing, and feeding the result to _FromDictionary restores
    ''' the same field values.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(10)
        dict("trnno") = Me._trnno
        dict("actionno") = Me._actionno
        dict("branchno") = Me._branchno
        dict("custno") = Me._custno
        dict("datum") = Me._datum
        dict("editdate") = Me._editdate
        dict("followupdate") = Me._followupdate
        dict("nota") = Me._nota
        dict("resultno") = Me._resultno
        dict("useredit") = Me._useredit
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so a query that selects only some columns loads
    ''' just those and leaves the rest untouched. A missing name is skipped rather than treated as
    ''' an error.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        ' Reused across lookups; each TryGetValue overwrites it before it is read.
        Dim ordinal As Int32 = 0
        If colidx.TryGetValue("trnno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._trnno = 0
            Else
                ' GetInt32 expects the column to hold a 32-bit integer and throws otherwise.
                Me._trnno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("actionno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._actionno = 0
            Else
                Me._actionno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("branchno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._branchno = 0
            Else
                Me._branchno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("custno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._custno = 0
            Else
                Me._custno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("datum", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._datum = Nothing
            Else
                ' The DateTime from the reader widens into the nullable field.
                Me._datum = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("editdate", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._editdate = Nothing
            Else
                Me._editdate = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("followupdate", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._followupdate = Nothing
            Else
                Me._followupdate = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("nota", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._nota = Nothing
            Else
                ' Not truncated to 255 characters here, unlike the property setter.
                Me._nota = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("resultno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._resultno = 0
            Else
                Me._resultno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("useredit", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                Me._useredit = 0
            Else
                Me._useredit = reader.GetInt32(ordinal)
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
