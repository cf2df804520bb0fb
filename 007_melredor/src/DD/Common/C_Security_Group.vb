Imports System.Runtime.Serialization
Imports melredor.Common
Imports Newtonsoft.Json
'''<summary>
''' Table: C_Security_Group
''' </summary>
Namespace DD.Common
''' <summary>
''' Maps one row of C_SECURITY_GROUP: a group with a description and an is_allow_by_default flag.
''' </summary>
<System.SerializableAttribute()>
<DataContractAttribute()>
Public Class C_Security_Group
	Inherits DDbase

    '''<summary>
	''' override of the __table property specified in the DDbase Base Class.
    ''' </summary>
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "C_SECURITY_GROUP"
		End Get
	End Property

    '''<summary>
	''' override of the __primarykey property specified in the DDbase Base Class.
    ''' </summary>
	<IgnoreDataMember()>
	Public Overrides Property __primarykey() As Object
		Get
			Return secgroupno
		End Get
		Set(value As Object)
			' Goes through the secgroupno setter, so setting the key by this route still raises
			' change tracking.
			secgroupno =  value
		End Set
	End Property

    '''<summary>
	''' override of the __pkcolname property specified in the DDbase Base Class.
    ''' </summary>
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "secgroupno"
		End Get
	End Property


	'''<summary>
	''' returns a string representation of the primary key column value
	''' </summary>
	Public ReadOnly Property secgroupno_NiceID() As String
		Get
			Return Me.secgroupno.ToString
		End Get
	End Property

	Private _secgroupno As Integer	
	'''<summary>
	''' Original Field: Auto Number (Long Integer) [PRIMARY KEY]
	''' </summary>
	<DataMember()>
    Public Overridable Property secgroupno() As Integer
        Get
            Return Me._secgroupno
        End Get
        Set (value As Integer)
            Dim triggeredChange As Boolean = False
            ' PropertyModify may replace the incoming value, so the comparison below uses its
            ' result.
            value = MyBase.PropertyModify("secgroupno", value)
            If Me._secgroupno <> value Then
                triggeredChange = True
            End If

            If triggeredChange Then
                Me._secgroupno = value
                Me.PropertyHasChanged("secgroupno")
            End If
        End Set
    End Property

	Private _description As String	
	'''<summary>
	''' Details<br />
    ''' column length = 255
	''' Original Field: Character (Text)  
	''' </summary>
	<DataMember()>
    Public Overridable Property description() As String
        Get
            Return Me._description
        End Get
        Set (value As String)
	
		Dim triggeredChange as Boolean = False
		
		 ' Matches the 255-character column. For example, a 300-character description keeps its
		 ' first 255 characters. Truncation alone forces a change notification.
		 If value IsNot Nothing AndAlso value.Length > 255 Then
            	value = value.Substring(0,255)
            		triggeredChange = True
		End If
            	

            ' PropertyModify runs after truncation, so it sees at most 255 characters. Its result
            ' is not truncated again.
            value = DirectCast(MyBase.PropertyModify("description", value), String)
            If value IsNot Nothing Then
		    If Not value.Equals(Me._description) Then
			triggeredChange = True
			End If
            Else
			If Not Me._description Is Nothing Then
				triggeredChange =  True
			End If
            End If
            If triggeredChange Then
                Me._description = value
                Me.PropertyHasChanged("description")
            End If
        End Set
    End Property	
	Private _is_allow_by_default As Boolean	
	'''<summary>
	''' Original Field: Boolean (Byte)  
	''' </summary>
	<DataMember()>
    Public Overridable Property is_allow_by_default() As Boolean
        Get
            Return Me._is_allow_by_default
        End Get
        Set (value As Boolean)
            Dim triggeredChange As Boolean = False
            ' A change is raised only when the value after PropertyModify differs from the stored
            ' flag.
            value = MyBase.PropertyModify("is_allow_by_default", value)
            If Me._is_allow_by_default <> value Then
                triggeredChange = True
            End If

            If triggeredChange Then
                Me._is_allow_by_default = value
                Me.PropertyHasChanged("is_allow_by_default")
            End If
        End Set
    End Property	

	'''<summary>
	'''Returns a dictionary object where the keys are the column names for the table,
	'''with associated values and datatypes setup for this table.
    '''It is primarily used for internal conversion of Field Names to DB Colum Names; specifically with the
    '''DDBase._ExpandFields Function. This is a function equivalent to the Protected _FieldMap Variable
	'''</summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)

        ' Keys are the names accepted by SanitizeDictionary, one per column of this table.
        Dim _FieldMap As New Dictionary(Of String, Type)(3)

		_FieldMap("secgroupno") = GetType(Integer)
		_FieldMap("description") = GetType(String)
		_FieldMap("is_allow_by_default") = GetType(Boolean)
		Return _FieldMap
    End Function
    Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
	
    ''' <summary>
    ''' Writes backing fields directly, so no change is raised and description is not truncated.
    ''' Keys missing from dict leave their fields unchanged, and DBNull gives 0, Nothing or False.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If (sanitize) Then 
            dict = _SanitizeDictionary(dict)
		End If

        Dim _tmp As Object = Nothing
        If dict.TryGetValue("secgroupno", _tmp) Then
            If _tmp Is DBNull.Value Then
                Me._secgroupno = 0
            Else
                Me._secgroupno =  _tmp
            End If
        End If
        If dict.TryGetValue("description", _tmp) Then
            If _tmp Is DBNull.Value Then
                Me._description = Nothing
            Else
                Me._description =  _tmp
            End If
        End If
        If dict.TryGetValue("is_allow_by_default", _tmp) Then
            If _tmp Is DBNull.Value Then
                Me._is_allow_by_default = False
            Else
                Me._is_allow_by_default =  _tmp
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys match those read by _FromDictionary, so the output can be read back into another
    ''' instance.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim res As New Dictionary(Of String, Object)(3)
        res("secgroupno") = Me._secgroupno
        res("description") = Me._description
        res("is_allow_by_default") = Me._is_allow_by_default
        return res
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns not in it are skipped. The typed
    ''' getters expect Int32, String and Boolean columns, and the setters are bypassed.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim x As Integer = 0
        If colidx.TryGetValue("secgroupno", x) Then
            If reader.IsDBNull(x) Then
                Me._secgroupno = 0
            Else
            Me._secgroupno = reader.GetInt32(x)
        	    End If
        End If
        If colidx.TryGetValue("description", x) Then
            If reader.IsDBNull(x) Then
                Me._description = Nothing
            Else
            Me._description = reader.GetString(x)
        	    End If
        End If
        If colidx.TryGetValue("is_allow_by_default", x) Then
            If reader.IsDBNull(x) Then
                Me._is_allow_by_default = False
            Else
            Me._is_allow_by_default = reader.GetBoolean(x)
        	    End If
        End If
    End Sub
End Class
End Namespace
