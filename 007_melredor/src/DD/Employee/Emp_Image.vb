' Maps one row of the EMP_IMAGE table to an object with an integer key, empimageno, and two
' nullable foreign keys, employeeno and docimgno, whose setters pass through the PropertyModify
' and PropertyHasChanged hooks. Each foreign key has a related object (Employee, Docimg) that is
' loaded lazily and cached in a private field. Assigning a key clears that cache, while the setX
' methods set the cache and the key together. Loading and foreign-key existence checks go through
' the MelreDorContext held in _ddx. Rows enter through _FromDictionary or _FromSQLReader, which
' write the backing fields directly, and leave through _ToDictionary.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Dynamic
Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace DD.Employee

<System.Serializable()> _
<System.Runtime.Serialization.DataContract()> _
public class Emp_Image
	Inherits DDbase
	
    Public Sub New()

        
    End Sub

  
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Overrides ReadOnly Property __table() As String
        Get
            Return "EMP_IMAGE"
        End Get
    End Property
	
	''' <summary>
	''' The key is exposed as Object, so the setter hands it to the empimageno setter, which narrows
	''' it to Integer and applies the usual change tracking.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Overrides Property __primarykey() As Object
		Get
			return Me.empimageno
		End Get
		Set(ByVal Value As Object)
			Me.empimageno = Value
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Overrides ReadOnly Property __pkcolname as String
		Get
			Return "empimageno"
		End Get
	End Property
	
	Public ReadOnly Property empimageno_NiceID As String
		Get
			return Me.empimageno.ToString
		End Get
	End Property
	
	Private _empimageno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Overridable Property empimageno as Integer 
		Get
			Return Me._empimageno
		End Get
		Set(value AS Integer)
			Dim changed As Boolean = false
			' PropertyModify may replace the incoming value, and the comparison and the change
			' notification both use that returned value.
			value = PropertyModify("empimageno", value)
			If Me._empimageno <> value Then
				changed = True
			End If
			If changed Then
				Me._empimageno = value
				PropertyHasChanged("empimageno")
				
			End If
				
		End Set
			
	End Property
	
	Private _employeeno as Nullable(Of Integer) 			
	<System.Runtime.Serialization.DataMember()> _
	Overridable Property employeeno as Nullable(Of Integer) 
		Get
			Return Me._employeeno
		End Get
		Set(value AS Nullable(Of Integer))
			' Zero counts as "no employee", so 0 is stored as Nothing; assigning 0 when the key is
			' already Nothing raises no change.
			If value = 0 Then value = Nothing
			Dim changed As Boolean = false
			value = PropertyModify("employeeno", value)
			If value Is Nothing Then
				If Me._employeeno IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(Me._employeeno) Then
				changed = True
			End If
			If changed Then
				' The existence check is skipped when there is no context, when the key is being
				' cleared, while the context is loading, or when __checkForeignExists is off.
				' Because the exception is thrown before any field is written, a failed assignment
				' leaves the object unchanged.
				If Not Me._ddx is Nothing andalso value IsNot Nothing Then
					If not me._ddx._loading And me.__checkForeignExists then
						If Not Me._ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
							Throw New DatabaseNotFoundException(string.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Image]", value))
						End If
					End If
				End If
				' The cached Employee is dropped so the next read of Employee fetches the row for
				' the new key instead of returning the old one.
				Me._Employee = Nothing
				Me._employeeno = value
				PropertyHasChanged("employeeno")
				
			End If
				
		End Set
			
	End Property
	
	Private _Employee As Global.melredor.Employee.Employees = Nothing			
	<JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<Browsable(True)> _
	Overridable ReadOnly Property Employee() As Global.melredor.Employee.Employees
		Get
			' With no key this returns Nothing and never loads. With a key and an empty cache, it
			' does an uncached load when __AutoLoad is on and throws otherwise. If __AutoLoad is
			' on but no context is set, loadEmployee returns quietly and this still yields
			' Nothing.
			if _employeeno Is Nothing Then
				return Nothing
			Else
				If Me._Employee Is Nothing Then
					If Me.__AutoLoad Then
						loadEmployee(False, False)
					Else
						Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
					End If
				End If
			End If
			Return Me._Employee
				
		End Get
			
	end property
	
	Public ReadOnly Property employeeno_NiceID As String
		Get
			If Me.employeeno Is Nothing Then
				return nothing
			Else
				Return Me.employeeno.ToString
			End if
		End Get
	End Property
	
	''' <summary>
	''' This only tells whether the cache is filled, not whether the cached object matches the
	''' current employeeno.
	''' </summary>
	Public Function isloadedEmployee() As Boolean
		If Me._Employee Is Nothing Then
			Return false
		End If
		Return true
	End Function
	
	Public Sub unloadEmployee()
		Me._Employee = Nothing
	End Sub
	
	''' <summary>
	''' Without a context this is a silent no-op under __AutoLoad and an error otherwise.
	''' </summary>
	Public Overloads Sub loadEmployee(Optional ByVal reload As Boolean = false, Optional ByVal cached As Boolean = false)
        Dim ctx As MelreDorContext = Me._ddx
        If ctx Is Nothing Then
            If not Me.__AutoLoad Then
                Throw New Exception("_ddx DataContext not set - loadEmployee")
            End If
			
            Return
        End If
		
		If Me._employeeno Is Nothing Then
			Me._Employee = Nothing
		Else
			If Me._Employee IsNot Nothing Then
				' With a cached object, reload forces a fetch. Otherwise the method exits when the
				' cached key equals _employeeno, and fetches again only when the two differ.
				If reload = True Then GoTo DO_LOAD
				If Me._Employee Is Nothing OrElse Not (Me._Employee.__primarykey <> Me._employeeno) Then Exit Sub
			End If
			DO_LOAD:
			
			' The cached flag chooses ctx.LoadCached over ctx.Load for the fetch.
			If cached then
				Me._Employee = ctx.LoadCached(of Global.melredor.Employee.Employees)(Me._employeeno)
			Else
				Me._Employee = ctx.Load(of Global.melredor.Employee.Employees)(Me._employeeno)
			End If
		End If
        
    End Sub
	
	''' <summary>
	''' Sets the cache and the key directly, bypassing PropertyModify and the existence check. A
	''' change is reported when the key changes or when ob is Nothing. For example, passing an
	''' object whose key is 42 while employeeno is already 42 swaps the cache but raises no event.
	''' </summary>
	Public Sub setEmployee(ByVal ob As Global.melredor.Employee.Employees)
		Dim OriginalObject AS Boolean
        If isloadedEmployee() Then
            If Not (Me.Employee Is ob) Then
				OriginalObject = True
            Else
                OriginalObject = False
            End If
        Else
            OriginalObject = True
        End If
		
		Me._Employee = ob
		
		If ob Is Nothing Then
			Me._employeeno = Nothing
		Else
			If Not Me._employeeno Is Nothing AndAlso Me._employeeno = ob.__primarykey Then
				OriginalObject = False
			Else
				' The related object's key is an Object, so it is converted here to the Integer
				' stored in the nullable field.
				Me._employeeno = Convert.ToInt32(ob.__primarykey)
				OriginalObject = True
				
			End If
		End If
		
		If OriginalObject Then
            PropertyHasChanged("employeeno")
        End If
		
    End Sub
	
	Private _docimgno as Nullable(Of Integer) 			
	<System.Runtime.Serialization.DataMember()> _
	Overridable Property docimgno as Nullable(Of Integer) 
		Get
			Return Me._docimgno
		End Get
		Set(value AS Nullable(Of Integer))
			' As with employeeno, a docimgno of 0 is normalised to Nothing before any comparison.
			If value = 0 Then value = Nothing
			Dim changed As Boolean = false
			value = PropertyModify("docimgno", value)
			If value Is Nothing Then
				If Me._docimgno IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(Me._docimgno) Then
				changed = True
			End If
			If changed Then
				If Not Me._ddx is Nothing andalso value IsNot Nothing Then
					If not me._ddx._loading And me.__checkForeignExists then
						If Not Me._ddx.Exists(Of Global.melredor.Common.C_Document_Image)(value) Then
							Throw New DatabaseNotFoundException(string.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Emp_Image]", value))
						End If
					End If
				End If
				' The cached Docimg is cleared so that a later access loads the image for the new
				' key.
				Me._Docimg = Nothing
				Me._docimgno = value
				PropertyHasChanged("docimgno")
				
			End If
				
		End Set
			
	End Property
	
	Private _Docimg as Global.melredor.Common.C_Document_Image = Nothing			
	<JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<Browsable(True)> _
	Overridable ReadOnly Property Docimg() As Global.melredor.Common.C_Document_Image
		Get
			' Follows the same rules as Employee: no key gives Nothing, and an empty cache either
			' autoloads or throws, depending on __AutoLoad.
			if _docimgno Is Nothing Then
				return Nothing
			Else
				If Me._Docimg Is Nothing Then
					If Me.__AutoLoad Then
						loadDocimg(False, False)
					Else
						Throw New Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
					End If
				End If
			End If
			Return Me._Docimg
				
		End Get
			
	end property
	
	Public ReadOnly Property docimgno_NiceID As String
		Get
			If Me.docimgno Is Nothing Then
				return nothing
			Else
				Return Me.docimgno.ToString
			End if
		End Get
	End Property
	
	Public Function isloadedDocimg() As Boolean
		If Me._Docimg Is Nothing Then
			Return false
		End If
		Return true
	End Function
	
	Public Sub unloadDocimg()
		Me._Docimg = Nothing
	End Sub
	
	Public Overloads Sub loadDocimg(Optional ByVal reload As Boolean = false, Optional ByVal cached As Boolean = false)
        Dim ctx As MelreDorContext = Me._ddx
        If ctx Is Nothing Then
            If not Me.__AutoLoad Then
                Throw New Exception("_ddx DataContext not set - loadDocimg")
            End If
			
            Return
        End If
		
		If Me._docimgno Is Nothing Then
			Me._Docimg = Nothing
		Else
			If Me._Docimg IsNot Nothing Then
				' A forced reload always fetches; otherwise a cached image whose key still equals
				' _docimgno is kept.
				If reload = True Then GoTo DO_LOAD
				If Me._Docimg Is Nothing OrElse Not (Me._Docimg.__primarykey <> Me._docimgno) Then Exit Sub
			End If
			DO_LOAD:
			
			If cached then
				Me._Docimg = ctx.LoadCached(of Global.melredor.Common.C_Document_Image)(Me._docimgno)
			Else
				Me._Docimg = ctx.Load(of Global.melredor.Common.C_Document_Image)(Me._docimgno)
			End If
		End If
        
    End Sub
	
	''' <summary>
	''' Works like setEmployee: clearing always reports a docimgno change, and an object whose key
	''' equals the current docimgno reports none.
	''' </summary>
	Public Sub setDocimg(ByVal ob As Global.melredor.Common.C_Document_Image)
		Dim OriginalObject AS Boolean
        If isloadedDocimg() Then
            If Not (Me.Docimg Is ob) Then
				OriginalObject = True
            Else
                OriginalObject = False
            End If
        Else
            OriginalObject = True
        End If
		
		Me._Docimg = ob
		
		If ob Is Nothing Then
			Me._docimgno = Nothing
		Else
			If Not Me._docimgno Is Nothing AndAlso Me._docimgno = ob.__primarykey Then
				OriginalObject = False
			Else
				Me._docimgno = Convert.ToInt32(ob.__primarykey)
				OriginalObject = True
				
			End If
		End If
		
		If OriginalObject Then
            PropertyHasChanged("docimgno")
        End If
		
    End Sub
	

    ''' <summary>
    ''' Supplies the name-to-type map that SanitizeDictionary uses. The relation names Employee and
    ''' Docimg are listed under their key type, Nullable(Of Integer).
    ''' </summary>
    Private shared Function _Fields() As Dictionary(of String,Type)
        Dim f as new Dictionary(of String,Type)(3)
		f("empimageno") = GetType(Integer)
		f("employeeno") = GetType(Nullable(of Integer))
		f("Employee") = GetType(Nullable(of Integer))
		f("docimgno") = GetType(Nullable(of Integer))
		f("Docimg") = GetType(Nullable(of Integer))
	
		Return f
    End Function
	
    Public shared Function _SanitizeDictionary(dict as Dictionary(of String,Object)) As Dictionary(of String,Object)
        Return SanitizeDictionary(_Fields,dict)
    End Function
    
    ''' <summary>
    ''' Writes the backing fields directly, so PropertyModify, change events, the zero-to-Nothing
    ''' rule and existence checks are all skipped. Missing keys leave their fields as they were, and
    ''' cached related objects are not cleared.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict as Dictionary(of String,Object), Optional sanitize as Boolean = false)
        Dim ob AS Object = Nothing
        If sanitize = True Then dict = _SanitizeDictionary(dict)
		
		If dict.TryGetValue("empimageno",ob) Then
			If ob Is DBNull.Value Then 
				' For the non-nullable key, assigning Nothing stores 0.
				Me._empimageno = Nothing
			Else
				Me._empimageno = CType(ob,Integer)
			End If
		End If
		
		
		If dict.TryGetValue("employeeno",ob) Then
			If ob Is DBNull.Value Then 
				Me._employeeno = Nothing
			Else
				Me._employeeno = CType(ob,Nullable(of Integer))
			End If
		End If
		
		
		If dict.TryGetValue("docimgno",ob) Then
			If ob Is DBNull.Value Then 
				Me._docimgno = Nothing
			Else
				Me._docimgno = CType(ob,Nullable(of Integer))
			End If
		End If
		
		
	End Sub
    
    ''' <summary>
    ''' Only the three key fields are exported. An unset nullable is stored as Nothing rather than
    ''' DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(of String,Object)
        Dim dict as new Dictionary(of String,Object)(3)
        
		dict("empimageno") = _empimageno
		dict("employeeno") = _employeeno
		dict("docimgno") = _docimgno
        
		Return dict
    End Function


	
    ''' <summary>
    ''' colidx maps column names to reader ordinals, and a column missing from it leaves its field
    ''' unchanged. As in _FromDictionary, no change tracking or existence checks run. GetInt32
    ''' expects each column to be a 32-bit integer.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(of String,Integer))
        Dim idx As Integer = 0
   		If colidx.TryGetValue("empimageno", idx) Then
			If reader.IsDBNull(idx) Then
				Me._empimageno = Nothing
			Else
				Me._empimageno =  reader.GetInt32(idx) 
			End If
		End If
		
		
		If colidx.TryGetValue("employeeno", idx) Then
			If reader.IsDBNull(idx) Then
				Me._employeeno = Nothing
			Else
				Me._employeeno =  reader.GetInt32(idx) 
			End If
		End If
		
		
		If colidx.TryGetValue("docimgno", idx) Then
			If reader.IsDBNull(idx) Then
				Me._docimgno = Nothing
			Else
				Me._docimgno =  reader.GetInt32(idx) 
			End If
		End If
		
		
	End Sub

End Class

End Namespace
