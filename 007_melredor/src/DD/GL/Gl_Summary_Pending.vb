' Maps one row of the GL_SUMMARY_PENDING table, which holds only an integer key and one nullable
' date. Setters run PropertyModify and raise PropertyHasChanged only when the value actually
' changes. The dictionary and data-reader loaders write the backing fields directly without
' notification, and _ToDictionary exports both fields under their column names.
Namespace DD.GL
<Serializable>
<System.Runtime.Serialization.DataContract()>
Public Class Gl_Summary_Pending
    Inherits DDbase


#Region " base methods "

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "GL_SUMMARY_PENDING"
        End Get
    End Property

    ''' <summary>
    ''' Setting the key goes through the glsummarypending_no property, so it is tracked like any
    ''' other edit. CInt rounds halves to even and throws on values it cannot convert.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return glsummarypending_no
        End Get
        Set(value As Object)
            glsummarypending_no = CInt(value)
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "glsummarypending_no"
        End Get
    End Property


#End Region

#Region " Column Helper Properties "

    Public ReadOnly Property glsummarypending_no_NiceID As String
        Get
            ' A row whose key was never set shows "0", the Integer default.
            Return glsummarypending_no.ToString
        End Get
    End Property


#End Region

#Region " Column Properties "


    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property glsummarypending_no As Integer
        Get
            Return _glsummarypending_no
        End Get
        Set(value As Integer)
            Dim dirty As Boolean = False
            ' PropertyModify's result is what gets compared, so an unchanged key raises no
            ' notification.
            value = PropertyModify("glsummarypending_no", value)
            If _glsummarypending_no <> value Then
                dirty = True
            End If
            If dirty Then
                _glsummarypending_no = value
                PropertyHasChanged("glsummarypending_no")
            End If
        End Set
    End Property
    Private _glsummarypending_no As Integer

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property gldate As Date?
        Get
            Return _gldate
        End Get
        Set(value As Date?)
            Dim dirty As Boolean = False
            ' A null date counts as a change only when the current value is non-null. Equals
            ' compares date and time, so any difference in ticks marks the field dirty.
            value = PropertyModify("gldate", value)
            If value Is Nothing Then
                If _gldate IsNot Nothing Then
                    dirty = True
                End If
            ElseIf Not value.Equals(_gldate) Then
                dirty = True
            End If
            If dirty Then
                _gldate = value
                PropertyHasChanged("gldate")
            End If
        End Set
    End Property
    Private _gldate As Date?


#End Region

#Region " Serialized DB Fields and Methods "

    ''' <summary>
    ''' Both entries must stay in step with _FromDictionary, _ToDictionary and _FromSQLReader.
    ''' Repeating a name would make Add throw.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim types As New Dictionary(Of String, Type)(2)
        types.Add("glsummarypending_no", GetType(Integer))
        types.Add("gldate", GetType(Date?))
        Return types
    End Function

    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Fields are written directly, without PropertyModify or change notification. A missing key
    ''' leaves its field as it was, and DBNull resets it to 0 or Nothing.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim value As Object = Nothing
        If dict.TryGetValue("glsummarypending_no", value) Then
            If value Is DBNull.Value Then _glsummarypending_no = Nothing Else _glsummarypending_no = value
        End If
        If dict.TryGetValue("gldate", value) Then
            If value Is DBNull.Value Then _gldate = Nothing Else _gldate = value
        End If
    End Sub

    ''' <summary>
    ''' The output can be fed back to _FromDictionary; an empty date is boxed as Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(2)
        dict.Add("glsummarypending_no", _glsummarypending_no)
        dict.Add("gldate", _gldate)
        Return dict
    End Function

    ''' <summary>
    ''' Only columns listed in colidx are read, and a null key column yields 0.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("glsummarypending_no", idx) Then
            If reader.IsDBNull(idx) Then _glsummarypending_no = Nothing Else _glsummarypending_no = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("gldate", idx) Then
            If reader.IsDBNull(idx) Then _gldate = Nothing Else _gldate = reader.GetDateTime(idx)
        End If
    End Sub

#End Region

#Region " Constructors "


#End Region


End Class
End Namespace
