Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports melredor.Common
Imports Newtonsoft.Json
'''<summary>
''' Table: C_Security_Access_Extra
''' </summary>
Namespace DD.Common
''' <summary>
''' Maps one row of C_SECURITY_ACCESS_EXTRA: a single extrakey with its granted flag, optionally
''' linked to a C_Security_Access row through secaccessno.
''' </summary>
<System.SerializableAttribute()>
<DataContractAttribute()>
Public Class C_Security_Access_Extra
	Inherits DDbase

    '''<summary>
	''' override of the __table property specified in the DDbase Base Class.
    ''' </summary>
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "C_SECURITY_ACCESS_EXTRA"
		End Get
	End Property

    '''<summary>
	''' override of the __primarykey property specified in the DDbase Base Class.
    ''' </summary>
	<IgnoreDataMember()>
	Public Overrides Property __primarykey() As Object
		Get
			Return secextrano
		End Get
		Set(value As Object)
			' Goes through the secextrano setter, so setting the key by this route still raises
			' change tracking.
			secextrano =  value
		End Set
	End Property

    '''<summary>
	''' override of the __pkcolname property specified in the DDbase Base Class.
    ''' </summary>
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "secextrano"
		End Get
	End Property


	'''<summary>
	''' returns a string representation of the primary key column value
	''' </summary>
	Public ReadOnly Property secextrano_NiceID() As String
		Get
			Return Me.secextrano.ToString
		End Get
	End Property

	Private _secextrano As Integer	
	'''<summary>
	''' Primary key for security access extras
	''' Original Field: Auto Number (Long Integer) [PRIMARY KEY]
	''' </summary>
	<DataMember()>
    Public Overridable Property secextrano() As Integer
        Get
            Return Me._secextrano
        End Get
        Set (value As Integer)
            Dim triggeredChange As Boolean = False
            ' PropertyModify may replace the incoming value, so the comparison below uses its
            ' result, not the caller's value.
            value = MyBase.PropertyModify("secextrano", value)
            If Me._secextrano <> value Then
                triggeredChange = True
            End If

            If triggeredChange Then
                Me._secextrano = value
                Me.PropertyHasChanged("secextrano")
            End If
        End Set
    End Property

	Private _secaccessno As Nullable(Of Integer)	
	'''<summary>
    ''' foreign key to C_SECURITY_ACCESS
	''' Original Field: Number (Long Integer) 
    ''' Foreign to: <see cref="Common.C_Security_Access" />
	''' </summary>
	<DataMember()>
    Public Overridable Property secaccessno() As Nullable(Of Integer)
        Get
            Return Me._secaccessno
        End Get
        Set (value As Nullable(Of Integer))
            
		' A key of zero is stored as Nothing, so 0 and Nothing both mean "no linked access
		' record". Zero never reaches the existence check.
		If If(Not value Is Nothing, CBool(value = 0), CBool(Nothing)) Then
			value = Nothing
		End If

            Dim triggeredChange As Boolean = False
            value = DirectCast(MyBase.PropertyModify("secaccessno", value), Nullable(Of Integer))
            If Not value Is Nothing Then
		    If Not value.Equals(Me._secaccessno) Then
			triggeredChange = True
			End If
            Else
			If Not Me._secaccessno Is Nothing Then
				triggeredChange =  True
			End If
            End If
	
            If triggeredChange Then
                ' The existence check only runs with a data context, a non-null key, no load in
                ' progress and __checkForeignExists set. Clearing the link to Nothing is never
                ' checked.
                If Not MyBase._ddx Is Nothing AndAlso Not value Is Nothing AndAlso
                   (Not MyBase._ddx._loading And __checkForeignExists) AndAlso
                   Not MyBase._ddx.Exists(Of C_Security_Access)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_SECURITY_ACCESS #{0} Does Not Exist In Database [C_Security_Access_Extra]", value))
                End If

                ' Drops any loaded Secaccess so the next read loads the record for the new key
                ' instead of the old one.
                Me._Secaccess = Nothing

                Me._secaccessno = value

                Me.PropertyHasChanged("secaccessno")
            End If
        End Set
    End Property	

    '''<summary>
	''' Loads and returns the dd.Common.C_Security_Access object specified by the FK (Foreign Key) property [RelativeItem=C_Security_Access, db=melredor]
    ''' </summary>
	<IgnoreDataMember(), JsonIgnore(), Browsable(True)>
    Public Overridable ReadOnly Property Secaccess() As Common.C_Security_Access
        Get
	    	' With no key this returns Nothing and never touches the data context.
	    	If Me._secaccessno Is Nothing Then
        			Return Nothing			
            End If

            If Me._Secaccess Is Nothing Then
                ' If AutoLoad is on but no data context is set, loadSecaccess returns without
                ' loading, and this getter returns Nothing.
                If Me.__AutoLoad Then
                    loadSecaccess()
                Else 
                    Throw New Exception("Attempted to access Secaccess before calling loadSecaccess [C_SECURITY_ACCESS]")
                End If
            End If
            Return Me._Secaccess
        End Get
    End Property

	'''<summary>
	''' returns a string representation of the Foreign Key secaccessno
	''' </summary>
	Public ReadOnly Property secaccessno_NiceID() As String
		Get
		If Me.secaccessno Is Nothing Then
			Return Nothing
		End If
		Return Me.secaccessno.ToString
		End Get
	End Property
    Private _Secaccess As Common.C_Security_Access = Nothing
    '''<summary>
    ''' Returns whether the dd.Common.C_Security_Access object specified by the FK (Foreign Key) property [RelativeItem=C_Security_Access, db=melredor] is loaded into the read only property Secaccess
    ''' </summary>
    Public Function isloadedSecaccess() As Boolean
        If _Secaccess Is Nothing Then
            Return False
        End If

        Return True
    End Function
	    '''<summary>
    ''' Unloads the dd.Common.C_Security_Access object specified by the FK (Foreign Key) property [RelativeItem=C_Security_Access, db=melredor] from the read only property Secaccess
    ''' </summary>
    Public Sub unloadSecaccess()
        _Secaccess = Nothing
    End Sub

    '''<summary>
    ''' Loads the dd.Common.C_Security_Access object specified by the FK (Foreign Key) property [RelativeItem=C_Security_Access, db=melredor] into the read only property Secaccess
    ''' </summary>
    Public Sub loadSecaccess(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' With no data context this returns quietly when AutoLoad is on, and throws otherwise.
        Dim ddx as MelreDorContext = _ddx
        
        If ddx Is Nothing Then
            If __AutoLoad Then
                return
            Else
                Throw new Exception("_ddx DataContext not set - loadSecaccess")
            End If
        End If

        If Me._secaccessno Is Nothing Then
            Me._Secaccess = Nothing
            Return
        End If 

        ' An object already loaded is kept unless reload is asked for or its key no longer matches
        ' secaccessno.
        If Not Me._Secaccess Is Nothing Then
            If reload Then
            
            Else If Not Me._Secaccess Is Nothing AndAlso Me._Secaccess.__primarykey <> Me._secaccessno Then
            
            Else Return
            End If
        End If    
        
        ' cached selects LoadCached instead of Load for this read.
        If cached
            Me._Secaccess = ddx.LoadCached(Of Common.C_Security_Access)(Me._secaccessno)
        Else
            Me._Secaccess = ddx.Load(Of Common.C_Security_Access)(Me._secaccessno)
        End If
    End Sub

    '''<summary>
    ''' Sets the dd.Common.C_Security_Access object specified by the FK (Foreign Key) property [RelativeItem=C_Security_Access, db=melredor] into the read only property Secaccess
	''' and updates the FK property secaccessno
    ''' </summary>
    Public Sub setSecaccess (ob as Common.C_Security_Access)
		' Writes the backing fields directly, so the zero-to-Nothing rule, PropertyModify and the
		' existence check of the secaccessno setter never run here.
		Dim propChange As Boolean

        If Me.isloadedSecaccess Then
            ' Compares by reference, so passing an equal but separate object still counts as a
            ' change at this point.
            propChange = Not (Me.Secaccess Is ob)
	    	Else
        	propChange = True
        End If

        Me._Secaccess = ob

	    If ob Is Nothing Then
        	Me._secaccessno = Nothing
	    Else If Me._secaccessno IsNot Nothing AndAlso Me._secaccessno = ob.__primarykey Then
            propChange = False
        	Else
		    ' The primary key is converted with Convert.ToInt32, so a key object that cannot
		    ' convert throws here after _Secaccess is already set.
		    Me._secaccessno = Convert.ToInt32(ob.__primarykey)
		    propChange = True
		End If
	    If propChange Then Me.PropertyHasChanged("secaccessno")
    End Sub


	Private _extrakey As String	
	'''<summary>
	''' Details<br />
    ''' column length = 255
	''' Original Field: Character (Text)  
	''' </summary>
	<DataMember()>
    Public Overridable Property extrakey() As String
        Get
            Return Me._extrakey
        End Get
        Set (value As String)
	
		Dim triggeredChange as Boolean = False
		
		 ' Matches the 255-character column. For example, a 300-character value keeps its first
		 ' 255 characters. Truncation forces a change notification even if the result equals the
		 ' current value.
		 If value IsNot Nothing AndAlso value.Length > 255 Then
            	value = value.Substring(0,255)
            		triggeredChange = True
		End If
            	

            value = DirectCast(MyBase.PropertyModify("extrakey", value), String)
            If value IsNot Nothing Then
		    If Not value.Equals(Me._extrakey) Then
			triggeredChange = True
			End If
            Else
			If Not Me._extrakey Is Nothing Then
				triggeredChange =  True
			End If
            End If
            If triggeredChange Then
                Me._extrakey = value
                Me.PropertyHasChanged("extrakey")
            End If
        End Set
    End Property	
	Private _granted As Boolean	
	'''<summary>
	''' Original Field: Boolean (Byte)  
	''' </summary>
	<DataMember()>
    Public Overridable Property granted() As Boolean
        Get
            Return Me._granted
        End Get
        Set (value As Boolean)
            Dim triggeredChange As Boolean = False
            value = MyBase.PropertyModify("granted", value)
            If Me._granted <> value Then
                triggeredChange = True
            End If

            If triggeredChange Then
                Me._granted = value
                Me.PropertyHasChanged("granted")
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

        ' Keys are the names accepted by SanitizeDictionary.
        Dim _FieldMap As New Dictionary(Of String, Type)(4)

		_FieldMap("secextrano") = GetType(Integer)
		_FieldMap("secaccessno") = GetType(Nullable(Of Integer))
		' The name Secaccess is also listed, typed as the nullable key rather than as the related
		' object.
		_FieldMap("Secaccess") = GetType(Nullable(Of Integer))	
		_FieldMap("extrakey") = GetType(String)
		_FieldMap("granted") = GetType(Boolean)
		Return _FieldMap
    End Function
    Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
	
    ''' <summary>
    ''' Writes backing fields directly: no change tracking, truncation, zero-to-Nothing rule or
    ''' existence check. Keys missing from dict leave their fields unchanged, and DBNull gives 0,
    ''' Nothing or False.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If (sanitize) Then 
            dict = _SanitizeDictionary(dict)
		End If

        Dim _tmp As Object = Nothing
        If dict.TryGetValue("secextrano", _tmp) Then
            If _tmp Is DBNull.Value Then
                Me._secextrano = 0
            Else
                Me._secextrano =  _tmp
            End If
        End If
        If dict.TryGetValue("secaccessno", _tmp) Then
            If _tmp Is DBNull.Value Then
                Me._secaccessno = Nothing
            Else
                Me._secaccessno =  _tmp
            End If
        End If
        If dict.TryGetValue("extrakey", _tmp) Then
            If _tmp Is DBNull.Value Then
                Me._extrakey = Nothing
            Else
                Me._extrakey =  _tmp
            End If
        End If
        If dict.TryGetValue("granted", _tmp) Then
            If _tmp Is DBNull.Value Then
                Me._granted = False
            Else
                Me._granted =  _tmp
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys match those read by _FromDictionary. A missing link is written as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim res As New Dictionary(Of String, Object)(4)
        res("secextrano") = Me._secextrano
        res("secaccessno") = Me._secaccessno
        res("extrakey") = Me._extrakey
        res("granted") = Me._granted
        return res
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns not in it are skipped. The typed
    ''' getters expect Int32, String and Boolean columns. Like _FromDictionary, this bypasses the
    ''' setters.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim x As Integer = 0
        If colidx.TryGetValue("secextrano", x) Then
            If reader.IsDBNull(x) Then
                Me._secextrano = 0
            Else
            Me._secextrano = reader.GetInt32(x)
        	    End If
        End If
        If colidx.TryGetValue("secaccessno", x) Then
            If reader.IsDBNull(x) Then
                Me._secaccessno = Nothing
            Else
            Me._secaccessno = reader.GetInt32(x)
        	    End If
        End If
        If colidx.TryGetValue("extrakey", x) Then
            If reader.IsDBNull(x) Then
                Me._extrakey = Nothing
            Else
            Me._extrakey = reader.GetString(x)
        	    End If
        End If
        If colidx.TryGetValue("granted", x) Then
            If reader.IsDBNull(x) Then
                Me._granted = False
            Else
            Me._granted = reader.GetBoolean(x)
        	    End If
        End If
    End Sub
End Class
End Namespace
