' Maps one row of the DB_SERVICEITEM_CONDITION table onto a change-tracked object with an integer
' key and two text columns. Values set through the public properties pass through PropertyModify,
' and PropertyHasChanged is raised only when the stored value differs. _FromDictionary and
' _FromSQLReader write the backing fields directly, so loading raises no change notifications.
' _ToDictionary emits the same three keys that _FromDictionary reads, so the two round-trip.
Imports System.Runtime.Serialization

Namespace DD.Customer

    <Serializable(), DataContract()> Public Class Db_Serviceitem_Condition
        Inherits DDbase

#Region " Properties "

        ''' <summary>
        ''' Backing field for the key; it is 0 until set, and it is 0 again after a DBNull is
        ''' loaded.
        ''' </summary>
        Private _db_serviceitem_conditionno As Integer
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "DB_SERVICEITEM_CONDITION"
            End Get
        End Property
        ''' <summary>
        ''' Exposes the key as Object for generic code. The setter goes through the typed property,
        ''' so PropertyModify and change notification still apply, and the incoming Object is
        ''' converted to Integer at run time.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return db_serviceitem_conditionno
            End Get
            Set(value As Object)
                db_serviceitem_conditionno = value
            End Set
        End Property
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "db_serviceitem_conditionno"
            End Get
        End Property
        ''' <summary>
        ''' Plain decimal text of the key: 42 gives "42", and a key never set gives "0".
        ''' </summary>
        Public ReadOnly Property db_serviceitem_conditionno_NiceID As String
            Get
                Return db_serviceitem_conditionno.ToString()
            End Get
        End Property
        <DataMember()> _
        Public Overridable Property db_serviceitem_conditionno As Integer
            Get
                Return _db_serviceitem_conditionno
            End Get
            Set(ByVal value As Integer)
                Dim haschanged As Boolean = False
                ' The value returned by PropertyModify, not the raw argument, is what gets
                ' compared and stored.
                value = PropertyModify("db_serviceitem_conditionno", value)
                If _db_serviceitem_conditionno <> value Then
                    haschanged = True
                End If
                If haschanged Then
                    _db_serviceitem_conditionno = value
                    Me.PropertyHasChanged("db_serviceitem_conditionno")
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
                ' Text longer than 255 characters is cut to its first 255 and is marked changed
                ' before any comparison. A 300-character input therefore raises PropertyHasChanged
                ' even when its first 255 characters equal the stored text.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
                value = PropertyModify("description", value)
                ' Nothing is handled apart because Equals cannot be called on it, and Nothing over
                ' Nothing is no change. Otherwise the comparison is ordinal and case-sensitive, so
                ' "abc" over "ABC" counts as a change.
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


        Private _nota As String
        <DataMember()> _
        Public Overridable Property nota As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                Dim haschanged As Boolean = False
                ' The same 255-character cut and change rules apply as for description.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
                value = PropertyModify("nota", value)
                If value Is Nothing Then
                    If _nota IsNot Nothing Then
                        haschanged = True
                    End If
                ElseIf Not value.Equals(_nota) Then
                    haschanged = True
                End If
                If haschanged Then
                    _nota = value
                    Me.PropertyHasChanged("nota")
                End If
            End Set
        End Property

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Maps each column name to its .NET type for the base SanitizeDictionary; a fresh
        ''' dictionary is built on every call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fd As New Dictionary(Of String, Type)(3)
            fd.Add("db_serviceitem_conditionno", GetType(Integer))
            fd.Add("description", GetType(String))
            fd.Add("nota", GetType(String))
            Return fd
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' A missing key leaves its field untouched. DBNull clears a field, so the key becomes 0
        ''' and text becomes Nothing. Any other value is assigned with a late-bound conversion,
        ''' which skips the setters' truncation, PropertyModify and notifications.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("db_serviceitem_conditionno", val) Then
                If val Is DBNull.Value Then
                    _db_serviceitem_conditionno = Nothing
                Else
                    _db_serviceitem_conditionno = val
                End If
            End If
            If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = val
                End If
            End If
            If dict.TryGetValue("nota", val) Then
                If val Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = val
                End If
            End If
        End Sub
        ''' <summary>
        ''' Holds the raw field values; a Nothing string stays Nothing rather than becoming DBNull.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(3)
            dict.Add("db_serviceitem_conditionno", _db_serviceitem_conditionno)
            dict.Add("description", _description)
            dict.Add("nota", _nota)
            Return dict
        End Function
        ''' <summary>
        ''' colidx maps column names to reader ordinals, so only columns present in the result set
        ''' are read. GetInt32 and GetString require those columns to hold an integer and text.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim iOrd As Integer = Nothing
            If colidx.TryGetValue("db_serviceitem_conditionno", iOrd) Then
                If reader.IsDBNull(iOrd) Then
                    _db_serviceitem_conditionno = Nothing
                Else
                    _db_serviceitem_conditionno = reader.GetInt32(iOrd)
                End If
            End If
            If colidx.TryGetValue("description", iOrd) Then
                If reader.IsDBNull(iOrd) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(iOrd)
                End If
            End If
            If colidx.TryGetValue("nota", iOrd) Then
                If reader.IsDBNull(iOrd) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(iOrd)
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
