' Maps one QUOTEADVERT row, keyed by advertno, with two text columns, advertdescription and nota.
' Values are loaded by _FromSQLReader or _FromDictionary straight into the backing fields, and
' _ToDictionary returns the same three keys. Edits through the setters cut text to the column
' length, pass the value through PropertyModify and raise PropertyHasChanged when the stored value
' changes.
Imports System.ComponentModel
Imports Newtonsoft
Imports System.Runtime.Serialization

Namespace DD.Quote
<Serializable, DataContract> Public Class Quoteadvert
    Inherits DDBase
    
#Region "Field Information Methods"

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim f As New Dictionary(Of String, Type)(3)
        f("advertno") = GetType(Integer)
        f("advertdescription") = GetType(String)
        f("nota") = GetType(String)
        Return f
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDBase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Assigns straight to the fields, so strings arriving here are not cut to 60 or 150 characters
    ''' and no notification is raised. Absent keys leave fields unchanged, and DBNull clears them,
    ''' giving 0 for advertno.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing

        If dict.TryGetValue("advertno", o) Then
            If o Is DBNull.Value Then
                Me._advertno = Nothing
            Else
                Me._advertno = o
            End If
        End If

        If dict.TryGetValue("advertdescription", o) Then
            If o Is DBNull.Value Then
                Me._advertdescription = Nothing
            Else
                Me._advertdescription = o
            End If
        End If

        If dict.TryGetValue("nota", o) Then
            If o Is DBNull.Value Then
                Me._nota = Nothing
            Else
                Me._nota = o
            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(3)
        d("advertno") = Me._advertno
        d("advertdescription") = Me._advertdescription
        d("nota") = Me._nota
        Return d
    End Function

    ''' <summary>
    ''' Reads only the columns present in colidx. advertno must be a 32-bit integer and the text
    ''' columns strings, and a NULL column clears its field.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ord As Integer = Nothing
        If colidx.TryGetValue("advertno", ord) Then
            If reader.IsDBNull(ord) Then
                Me._advertno = Nothing
            Else
                Me._advertno = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("advertdescription", ord) Then
            If reader.IsDBNull(ord) Then
                Me._advertdescription = Nothing
            Else
                Me._advertdescription = reader.GetString(ord)
            End If
        End If

        If colidx.TryGetValue("nota", ord) Then
            If reader.IsDBNull(ord) Then
                Me._nota = Nothing
            Else
                Me._nota = reader.GetString(ord)
            End If
        End If
    End Sub
#End Region
#Region "Base Overrides"

    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "QUOTEADVERT"
        End Get
    End Property

    ''' <summary>
    ''' Setting the key runs the advertno setter, so PropertyModify and the change notification
    ''' apply; the Object value is converted to Integer on the way in.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.advertno
        End Get
        Set(ByVal value As Object)
            Me.advertno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "advertno"
        End Get
    End Property
#End Region

#Region "Column Data Properties"

    '---------------------------

    Public ReadOnly Property advertno_NiceID() As String
        Get
            ' Never Nothing: a key of 0 yields "0".
            Return Me.advertno.ToString
        End Get
    End Property

    ''' <summary>
    ''' NOT NULL
    ''' LOCKED
    ''' 
    ''' </summary>
    ''' <value>As Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Private _advertno As Integer
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property advertno() As Integer
        Get
            Return Me._advertno
        End Get
        Set(ByVal value As Integer)
            Dim bModified As Boolean = False
            ' Whatever PropertyModify returns is compared with the stored key, and a notification
            ' is raised only if they differ.
            value = CInt(PropertyModify("advertno", value))

            If Me._advertno <> value Then
                bModified = True
            End If
            If bModified Then
                'Code to marshall data types prior to storage.
                Me._advertno = value

                Me.PropertyHasChanged("advertno")
            End If
        End Set
    End Property

    '---------------------------

    ''' <summary>
    ''' 
    ''' 
    ''' </summary>
    ''' <value>As String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private _advertdescription As String
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property advertdescription() As String
        Get
            Return Me._advertdescription
        End Get
        Set(ByVal value As String)
            Dim bModified As Boolean = False
            ' Text longer than 60 characters keeps its first 60, so a 75-character description is
            ' stored as characters 1 to 60. The cut itself marks the value modified, so the
            ' notification fires even if the shortened text equals what is already stored.
            If Not value Is Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                bModified = True
            End If
            value = CStr(PropertyModify("advertdescription", value))

            ' The same reference means no change. Otherwise, Nothing replacing non-null text, or
            ' text that differs by ordinal Equals, counts as a change. Assigning Nothing when the
            ' field is already Nothing leaves bModified False.
            If Me._advertdescription IsNot value Then
                If value Is Nothing OrElse Not value.Equals(Me._advertdescription) Then
                    bModified = True
                End If
            End If
            If bModified Then
                'Code to marshall data types prior to storage.
                Me._advertdescription = value

                Me.PropertyHasChanged("advertdescription")
            End If
        End Set
    End Property

    '---------------------------

    ''' <summary>
    ''' 
    ''' 
    ''' </summary>
    ''' <value>As String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private _nota As String
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property nota() As String
        Get
            Return Me._nota
        End Get
        Set(ByVal value As String)
            Dim bModified As Boolean = False
            ' Same rules as advertdescription with a 150-character limit: a 200-character note
            ' keeps its first 150 characters and is always reported as changed.
            If Not value Is Nothing AndAlso value.Length > 150 Then
                value = value.Substring(0, 150)
                bModified = True
            End If
            value = CStr(PropertyModify("nota", value))

            If Me._nota IsNot value Then
                ' Nothing replacing a stored note, or text that differs by ordinal comparison,
                ' marks a change; the same reference, or Nothing over Nothing, does not.
                If value Is Nothing OrElse Not value.Equals(Me._nota) Then
                    bModified = True
                End If
            End If
            If bModified Then
                'Code to marshall data types prior to storage.
                Me._nota = value

                Me.PropertyHasChanged("nota")
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
