' Maps rows of the DBLEADSTATUS table to an object keyed by the integer leadstatusno, with a
' description held to 150 characters. Property setters run values through the base class's
' PropertyModify and call PropertyHasChanged once the stored value actually changes.
' _FromDictionary and _FromSQLReader populate the fields directly and skip both steps.
' _ToDictionary produces the keys _FromDictionary expects, so its output reloads cleanly into
' another instance.
Namespace DD.Customer

    <Serializable()>
    <Runtime.Serialization.DataContract()>
    Public Class Dbleadstatus
        Inherits DDbase

        Public Sub New()
            MyBase.New()
        End Sub


        <Runtime.Serialization.IgnoreDataMember()>
        Overrides ReadOnly Property __table() As String
            Get
                Return "DBLEADSTATUS"
            End Get
        End Property

        ''' <summary>
        ''' Assigning the key uses the leadstatusno setter, so PropertyModify and change tracking
        ''' run; CInt converts Nothing to 0 and rounds 4.5 to 4.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Overrides Property __primarykey() As Object
            Get
                Return Me.leadstatusno
            End Get
            Set(value As Object)
                Me.leadstatusno = CInt(value)
            End Set
        End Property

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "leadstatusno"
            End Get
        End Property

        Public ReadOnly Property leadstatusno_NiceID() As String
            Get
                Return Me.leadstatusno.ToString()
            End Get
        End Property


        Private _leadstatusno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property leadstatusno() As Integer
            Get
                Return Me._leadstatusno
            End Get
            Set(value As Integer)
                Dim bln As Boolean = False
                ' The number that is compared and stored is PropertyModify's output through CInt,
                ' which maps Nothing to 0.
                value = CInt(Me.PropertyModify("leadstatusno", value))

                ' An unchanged number returns without touching the field or raising a notice.
                If Me._leadstatusno <> value Then
                    bln = True

                End If
                If bln Then
                    Me._leadstatusno = value
                    Me.PropertyHasChanged("leadstatusno")
                End If
            End Set
        End Property

        Private _description As String
        <Runtime.Serialization.DataMember()>
        Public Overridable Property description() As String
            Get
                Return Me._description
            End Get
            Set(value As String)
                Dim bln As Boolean = False

                ' Strings longer than 150 characters are cut to their first 150. The cut sets the
                ' flag, so PropertyHasChanged runs even when the cut text equals the stored text.
                If value IsNot Nothing Then
                    If value.Length > 150 Then
                        value = value.Substring(0, 150)
                        bln = True
                    End If
                End If

                ' The 150-character cut happens before this call, so a longer string returned by
                ' PropertyModify is kept intact.
                value = CStr(Me.PropertyModify("description", value))

                ' Clearing stored text to Nothing is a change; two strings are compared ordinally
                ' and case-sensitively, so "Open" and "open" differ.
                If value Is Nothing Then
                    If Me._description IsNot Nothing Then bln = True
                Else
                    If Not value.Equals(Me._description) Then bln = True
                End If

                If bln Then
                    Me._description = value
                    Me.PropertyHasChanged("description")
                End If
            End Set
        End Property

        Private Shared Function _Fields() As Dictionary(Of String, System.Type)
            Dim d As New Dictionary(Of String, Type)(2)
            d.Add("leadstatusno", GetType(Integer))
            d.Add("description", GetType(String))
            Return d
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' When sanitize is set, SanitizeDictionary's result for the _Fields map replaces the
            ' caller's dictionary for all reads that follow.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            ' A key that is not present leaves the field as is, and DBNull resets it, making
            ' leadstatusno 0. These are direct field writes, so PropertyModify, the 150-character
            ' cut and PropertyHasChanged are skipped.
            If dict.TryGetValue("leadstatusno", o) Then
                If o Is DBNull.Value Then
                    Me._leadstatusno = Nothing
                Else
                    Me._leadstatusno = CInt(o)
                End If
            End If
            If dict.TryGetValue("description", o) Then
                If o Is DBNull.Value Then
                    Me._description = Nothing
                Else
                    Me._description = CStr(o)
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Each field is boxed into the dictionary as it stands; an unset description is added
            ' as Nothing, not DBNull.
            Dim dict As New Dictionary(Of String, Object)(2)
            dict.Add("leadstatusno", Me._leadstatusno)
            dict.Add("description", Me._description)
            Return dict
        End Function

        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            ' Columns missing from colidx are not read; GetInt32 and GetString raise an error if
            ' the column's type does not match. Direct field assignment means no length cut and no
            ' change notice on this path.
            If colidx.TryGetValue("leadstatusno", i) Then
                If reader.IsDBNull(i) Then
                    Me._leadstatusno = Nothing
                Else
                    Me._leadstatusno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("description", i) Then
                If reader.IsDBNull(i) Then
                    Me._description = Nothing
                Else
                    Me._description = reader.GetString(i)
                End If
            End If
        End Sub
    End Class
End Namespace
