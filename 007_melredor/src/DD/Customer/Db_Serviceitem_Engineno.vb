' Maps one row of DB_SERVICEITEM_ENGINENO, an integer key plus one description, onto a
' change-tracked object. The property setters run values through PropertyModify and notify only on
' a real change. The dictionary and reader loaders fill the backing fields directly, without
' notifications. _ToDictionary writes the same two keys that _FromDictionary reads back.
Imports System.Runtime.Serialization

Namespace DD.Customer

    <Serializable(), DataContract()> Public Class Db_Serviceitem_Engineno
        Inherits DDbase

#Region " Properties "

        ''' <summary>
        ''' Key storage; it is 0 when unset or when a DBNull is loaded.
        ''' </summary>
        Private _db_serviceitem_enginenoid As Integer
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "DB_SERVICEITEM_ENGINENO"
            End Get
        End Property
        ''' <summary>
        ''' The Object setter delegates to the typed property, so the same PropertyModify call and
        ''' change check run, after a run-time conversion to Integer.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return db_serviceitem_enginenoid
            End Get
            Set(value As Object)
                db_serviceitem_enginenoid = value
            End Set
        End Property
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "db_serviceitem_enginenoid"
            End Get
        End Property
        ''' <summary>
        ''' Decimal text of the key, for example 7 becomes "7".
        ''' </summary>
        Public ReadOnly Property db_serviceitem_enginenoid_NiceID As String
            Get
                Return db_serviceitem_enginenoid.ToString()
            End Get
        End Property
        <DataMember()> _
        Public Overridable Property db_serviceitem_enginenoid As Integer
            Get
                Return _db_serviceitem_enginenoid
            End Get
            Set(ByVal value As Integer)
                Dim haschanged As Boolean = False
                ' Comparison and storage use whatever PropertyModify returns.
                value = PropertyModify("db_serviceitem_enginenoid", value)
                If _db_serviceitem_enginenoid <> value Then
                    haschanged = True
                End If
                If haschanged Then
                    _db_serviceitem_enginenoid = value
                    Me.PropertyHasChanged("db_serviceitem_enginenoid")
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
                ' Input over 255 characters keeps only its first 255 and is flagged as changed
                ' before comparing. Setting a 400-character string always notifies, even if the
                ' cut text matches the current value.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
                value = PropertyModify("description", value)
                ' Assigning Nothing counts as a change only if text was stored. A non-null value
                ' is compared ordinally and case-sensitively.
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
        ''' Supplies column names and types to the base SanitizeDictionary, newly built on each
        ''' call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fd As New Dictionary(Of String, Type)(2)
            fd.Add("db_serviceitem_enginenoid", GetType(Integer))
            fd.Add("description", GetType(String))
            Return fd
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Absent keys leave fields as they are. DBNull maps to 0 for the key and Nothing for the
        ''' text. Other values are converted late-bound and stored without truncation,
        ''' PropertyModify or change notification.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("db_serviceitem_enginenoid", val) Then
                If val Is DBNull.Value Then
                    _db_serviceitem_enginenoid = Nothing
                Else
                    _db_serviceitem_enginenoid = val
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
        ''' Exports the raw field values under the same keys _FromDictionary expects.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(2)
            dict.Add("db_serviceitem_enginenoid", _db_serviceitem_enginenoid)
            dict.Add("description", _description)
            Return dict
        End Function
        ''' <summary>
        ''' Only columns listed in colidx are read, using their ordinals; a DBNull gives 0 or
        ''' Nothing as in _FromDictionary.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim iOrd As Integer = Nothing
            If colidx.TryGetValue("db_serviceitem_enginenoid", iOrd) Then
                If reader.IsDBNull(iOrd) Then
                    _db_serviceitem_enginenoid = Nothing
                Else
                    _db_serviceitem_enginenoid = reader.GetInt32(iOrd)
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
