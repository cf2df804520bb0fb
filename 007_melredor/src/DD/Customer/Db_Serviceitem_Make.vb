' Maps one row of DB_SERVICEITEM_MAKE, an integer key and a description, onto a change-tracked
' object. Public setters filter values through PropertyModify and raise PropertyHasChanged only
' when the stored value differs. _FromDictionary and _FromSQLReader populate the fields directly
' without notifications. _ToDictionary returns the same two keys _FromDictionary consumes.
Imports System.Runtime.Serialization

Namespace DD.Customer

    <Serializable(), DataContract()> Public Class Db_Serviceitem_Make
        Inherits DDbase

#Region " Properties "

        ''' <summary>
        ''' Backing store for the key, left at 0 until assigned or after a DBNull is loaded.
        ''' </summary>
        Private _db_serviceitem_makeno As Integer
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "DB_SERVICEITEM_MAKE"
            End Get
        End Property
        ''' <summary>
        ''' Generic access to the key as Object. Writes are routed through db_serviceitem_makeno, so
        ''' they are converted to Integer at run time and tracked like any other edit.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return db_serviceitem_makeno
            End Get
            Set(value As Object)
                db_serviceitem_makeno = value
            End Set
        End Property
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "db_serviceitem_makeno"
            End Get
        End Property
        ''' <summary>
        ''' The key as decimal text, for example 3 gives "3".
        ''' </summary>
        Public ReadOnly Property db_serviceitem_makeno_NiceID As String
            Get
                Return db_serviceitem_makeno.ToString()
            End Get
        End Property
        <DataMember()> _
        Public Overridable Property db_serviceitem_makeno As Integer
            Get
                Return _db_serviceitem_makeno
            End Get
            Set(ByVal value As Integer)
                Dim haschanged As Boolean = False
                ' The result of PropertyModify replaces the argument before the comparison.
                value = PropertyModify("db_serviceitem_makeno", value)
                If _db_serviceitem_makeno <> value Then
                    haschanged = True
                End If
                If haschanged Then
                    _db_serviceitem_makeno = value
                    Me.PropertyHasChanged("db_serviceitem_makeno")
                End If
            End Set
        End Property


        Private _description As String
        <DataMember()> _
        Public Overridable Property description As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim haschanged As Boolean = False
                ' Anything over 255 characters is cut to 255 and forced to count as a change, so
                ' such a write notifies even if the cut text equals the stored text.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
                value = PropertyModify("description", value)
                ' Nothing replacing text is a change, and Nothing replacing Nothing is not; other
                ' strings are compared ordinally with case.
                If value Is Nothing Then
                    If _description IsNot Nothing Then
                        haschanged = True
                    End If
                ElseIf Not value.Equals(_description) Then
                    haschanged = True
                End If
                If haschanged Then
                    _description = value
                    Me.PropertyHasChanged("description")
                End If
            End Set
        End Property

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Column names with their types, rebuilt on every call for SanitizeDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fd As New Dictionary(Of String, Type)(2)
            fd.Add("db_serviceitem_makeno", GetType(Integer))
            fd.Add("description", GetType(String))
            Return fd
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Keys not present are ignored, and DBNull gives 0 or Nothing. Other values are stored by
        ''' late-bound conversion with no truncation, PropertyModify or notification.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("db_serviceitem_makeno", val) Then
                If val Is DBNull.Value Then
                    _db_serviceitem_makeno = Nothing
                Else
                    _db_serviceitem_makeno = val
                End If
            End If
            If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = val
                End If
            End If
        End Sub
        ''' <summary>
        ''' Raw field values under the keys _FromDictionary reads.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(2)
            dict.Add("db_serviceitem_makeno", _db_serviceitem_makeno)
            dict.Add("description", _description)
            Return dict
        End Function
        ''' <summary>
        ''' Reads only the columns present in colidx by ordinal. GetInt32 and GetString require
        ''' matching column types, and DBNull gives 0 or Nothing.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim iOrd As Integer = Nothing
            If colidx.TryGetValue("db_serviceitem_makeno", iOrd) Then
                If reader.IsDBNull(iOrd) Then
                    _db_serviceitem_makeno = Nothing
                Else
                    _db_serviceitem_makeno = reader.GetInt32(iOrd)
                End If
            End If
            If colidx.TryGetValue("description", iOrd) Then
                If reader.IsDBNull(iOrd) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(iOrd)
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
