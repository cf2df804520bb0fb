' Maps one INV_TILL_EMPLOYEE row, keyed by tillempno, that links a till (tillno) to an employee
' (employeeno), where both links are nullable keys. Each link setter passes the value through
' PropertyModify, treats 0 as no link, can check through _ddx that the referenced row exists,
' drops the cached related object and raises PropertyHasChanged. The related Inv_Tillno and
' Employees objects are fetched lazily by loadTill and loadEmployee, or assigned by setTill and
' setEmployee, which keep the object and its key in step. _FromDictionary and _FromSQLReader write
' the backing fields directly and skip all of those steps.
Imports melredor.DD.Employee
Imports Newtonsoft.Json

Namespace DD.Invoice
<Serializable(), System.Runtime.Serialization.DataContract()> _
Public Class Inv_Till_Employee
    Inherits DDbase


   <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides ReadOnly Property __table() As String
       Get
           Return "INV_TILL_EMPLOYEE"
       End Get
	End Property


''' <summary>
''' The key is exposed as Object for the base class, but the setter goes through tillempno, so the
''' value must convert with CInt and change tracking still applies.
''' </summary>
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides Property __primarykey() As Object
	  Get
          Return tillempno
	  End Get
		Set(ByVal value As Object)
			tillempno = CInt(value)
		End Set
	End Property

<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __pkcolname() As String
	Get
		Return "tillempno"
	End Get
End Property

Public ReadOnly Property tillempno_NiceID() As String
  Get
    Return tillempno.ToString()
  End Get
End Property

Private _tillempno As Integer

    ''' <summary>
    ''' PrimaryKey DBMS Data Type: int Nullable: False
    ''' </summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property tillempno() As Integer
	Get
		Return _tillempno
	End Get
	Set(ByVal value As Integer)

		Dim changed As Boolean = False

        ' PropertyModify may replace the incoming value, so whatever it returns is converted back
        ' and used from here on.
        Dim rvalue As Object = Me.PropertyModify("tillempno", value)
        value = CInt(rvalue)

		' Change notification fires only on a real change; assigning the current value again does
		' nothing.
		If Not _tillempno = value Then
			changed = True
		End If


		If changed Then
            _tillempno = value

			PropertyHasChanged("tillempno")
		End If

	End Set
End Property

Private _tillno As Integer?

    ''' <summary>
    ''' DBMS Data Type: int Nullable: True
    ''' </summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property tillno() As Integer?
	Get
		Return _tillno
	End Get
	Set(ByVal value As Integer?)

		Dim changed As Boolean = False

		' A zero key means no till, so setting tillno = 0 stores Nothing. When value is already
		' Nothing the comparison yields Nothing, which If treats as False.
		If value = 0 Then value = Nothing

        Dim rvalue As Object = Me.PropertyModify("tillno", value)
        value = CType(rvalue, Integer?)

		' Nullable change test: Nothing to Nothing is no change, Nothing to 7 or 7 to Nothing is a
		' change, and 7 to 7 is not.
		If value Is Nothing Then
            If _tillno IsNot Nothing Then changed = True
		Else
            If Not value.Equals(_tillno) Then changed = True
		End If

		If changed Then

            ' The existence check runs only when a context is attached, the new key is not
            ' Nothing, the context is not loading and __checkForeignExists is set; otherwise any
            ' key is accepted.
            If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso
                Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Inv_Tillno)(value) Then
                Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Inv_Till_Employee]", value))
            End If

      ' The cached till belongs to the old key, so it is dropped before the key changes, and the
      ' next Till access loads the new one.
      _Till = Nothing
			_tillno  = value
			PropertyHasChanged("tillno")
		End If

	End Set

End Property

''' <summary>
''' Cached related till; Nothing means not yet loaded, not necessarily no till.
''' </summary>
Private _Till As Inv_Tillno = Nothing

	<System.ComponentModel.Browsable(True)> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Till() As Inv_Tillno
		Get
			' With no key there is no till, so this returns without touching the context or
			' __AutoLoad.
			if _tillno Is Nothing Then Return Nothing

      If _Till Is Nothing Then
        ' With __AutoLoad on and no context, loadTill returns quietly, so this getter can still
        ' yield Nothing for a non-null key.
        If __AutoLoad Then
          Me.loadTill()
        Else
          Throw New Exception("Attempted to access Till before calling loadTill [INV_TILLNO]")
        End If
      End If
      Return _Till
		End Get
	End Property

    Public ReadOnly Property tillno_NiceID() As String
        Get
            If tillno Is Nothing Then Return Nothing
            Return tillno.ToString()
        End Get
    End Property

    Public Function isloadedTill() As Boolean
        If Me._Till Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    Public Sub unloadTill()
        Me._Till = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fresh fetch even when the loaded till already matches; cached chooses
    ''' LoadCached over Load on the context.
    ''' </summary>
    Public Sub loadTill(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

        Dim xdb As MelreDorContext = _ddx

        ' Without a context, auto-load mode treats loading as optional and leaves _Till as it was;
        ' outside that mode it is an error.
        If xdb Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadTill")
            End If
        End If

        If Not _tillno Is Nothing Then

            ' Skips the fetch when the cached till already carries the current key and no reload
            ' was asked for.
            If Not Me._Till Is Nothing AndAlso Not reload AndAlso Me._Till IsNot Nothing AndAlso Me._Till.__primarykey = _tillno Then Exit Sub

            If cached Then
                Me._Till = xdb.LoadCached(Of Inv_Tillno)(_tillno)
            Else
                Me._Till = xdb.Load(Of Inv_Tillno)(_tillno)
            End If

        Else
            Me._Till = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Assigns the related till and copies its key into _tillno, bypassing PropertyModify and the
    ''' existence check. Example: with _tillno = 5 and nothing loaded, setTill with a till keyed 5
    ''' caches it but raises no change; a till keyed 6 sets _tillno to 6 and notifies.
    ''' </summary>
    Public Sub setTill(ByVal ob As Inv_Tillno)

      Dim changed As Boolean
      
      ' First guess at changed: true unless this same instance is already loaded. The key
      ' comparison below can override it.
      If isloadedTill() Then
        If Not Me.Till Is ob Then
          changed = True
        Else
          changed = False
        End If
      Else
        changed = True
      End If


    
      _Till = ob

      ' Passing Nothing clears the key as well, and changed keeps the guess made above.
      If ob Is Nothing Then
          _tillno = Nothing
      Else
          If _tillno IsNot Nothing AndAlso _tillno = ob.__primarykey Then
          changed = False
        Else
            _tillno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If 

    
      If changed Then PropertyHasChanged("tillno")

    End Sub

	
Private _employeeno As Integer?

    ''' <summary>
    ''' DBMS Data Type: int Nullable: True
    ''' </summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property employeeno() As Integer?
	Get
		Return _employeeno
	End Get
	Set(ByVal value As Integer?)

		Dim changed As Boolean = False

		' Zero is stored as Nothing, the same rule as tillno.
		If value = 0 Then value = Nothing

        Dim rvalue As Object = Me.PropertyModify("employeeno", value)
        value = CType(rvalue, Integer?)

		If value Is Nothing Then
            If _employeeno IsNot Nothing Then changed = True
		Else
            If Not value.Equals(_employeeno) Then changed = True
		End If

		If changed Then

            ' Same guarded existence check as tillno, here against the Employees table.
            If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso
                Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Till_Employee]", value))
            End If

      ' Drops the employee cached for the old key before the new key is stored.
      _Employee = Nothing
			_employeeno  = value
			PropertyHasChanged("employeeno")
		End If

	End Set

End Property

Private _Employee As Global.melredor.Employee.Employees = Nothing

	<System.Runtime.Serialization.IgnoreDataMember()> _
    <JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Employee() As Global.melredor.Employee.Employees
		Get
			' A null employeeno short-circuits to Nothing before any lazy load or exception.
			if _employeeno Is Nothing Then Return Nothing

      If _Employee Is Nothing Then
        If __AutoLoad Then
          Me.loadEmployee()
        Else
          Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
        End If
      End If
      Return _Employee
		End Get
	End Property

    Public ReadOnly Property employeeno_NiceID() As String
        Get
            If employeeno Is Nothing Then Return Nothing
            Return employeeno.ToString()
        End Get
    End Property

    Public Function isloadedEmployee() As Boolean
        If Me._Employee Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    Public Sub unloadEmployee()
        Me._Employee = Nothing
    End Sub

    ''' <summary>
    ''' Works like loadTill: reload bypasses the match check and cached chooses LoadCached.
    ''' </summary>
    Public Sub loadEmployee(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

        Dim xdb As MelreDorContext = _ddx

        If xdb Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEmployee")
            End If
        End If

        If Not _employeeno Is Nothing Then

            If Not Me._Employee Is Nothing AndAlso Not reload AndAlso Me._Employee IsNot Nothing AndAlso Me._Employee.__primarykey = _employeeno Then Exit Sub

            If cached Then
                Me._Employee = xdb.LoadCached(Of Global.melredor.Employee.Employees)(_employeeno)
            Else
                Me._Employee = xdb.Load(Of Global.melredor.Employee.Employees)(_employeeno)
            End If

        Else
            Me._Employee = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Mirrors setTill. The employee's key becomes employeeno, and a change is raised when that key
    ''' differs from the stored one.
    ''' </summary>
    Public Sub setEmployee(ByVal ob As Global.melredor.Employee.Employees)

      Dim changed As Boolean
      
      If isloadedEmployee() Then
        If Not Me.Employee Is ob Then
          changed = True
        Else
          changed = False
        End If
      Else
        changed = True
      End If


    
      _Employee = ob

      If ob Is Nothing Then
          _employeeno = Nothing
      Else
          If _employeeno IsNot Nothing AndAlso _employeeno = ob.__primarykey Then
          changed = False
        Else
            _employeeno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If 

    
      If changed Then PropertyHasChanged("employeeno")

    End Sub

	

Sub New()
		MyBase.New()
		
    End Sub


#Region " Data Dictionary "

  ''' <summary>
  ''' Field-name-to-type map for SanitizeDictionary; the navigation names Till and Employee are also
  ''' listed with the key type Integer?. The 3 is only the initial capacity, and the dictionary
  ''' grows to hold all five entries.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)

    Dim Dict As New Dictionary(Of String, Type)(3)
    
		Dict("tillempno") = GetType(Integer)
    Dict("tillno") = GetType(Integer?)
    Dict("Till") = GetType(Integer?)
    Dict("employeeno") = GetType(Integer?)
    Dict("Employee") = GetType(Integer?)
    Return Dict

  End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
  End Function

  ''' <summary>
  ''' Loads state straight into the backing fields with no PropertyModify, no zero-to-Nothing rule,
  ''' no existence check and no PropertyHasChanged. The cached Till and Employee are not cleared,
  ''' and keys missing from dict leave their fields unchanged.
  ''' </summary>
  Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

    If sanitize Then
        dict = _SanitizeDictionary(dict)
    End If

    Dim o As Object = Nothing

    If dict.TryGetValue("tillempno", o) Then
      ' DBNull clears the field; for the non-nullable key, Nothing means 0.
      If o Is DBNull.Value Then
        _tillempno = Nothing
      Else
        _tillempno = CInt(o)
      End If

    End If

    If dict.TryGetValue("tillno", o) Then
      If o Is DBNull.Value Then
        _tillno = Nothing
      Else
        _tillno = CType(o, Integer?)
      End If

    End If

    If dict.TryGetValue("employeeno", o) Then
      If o Is DBNull.Value Then
        _employeeno = Nothing
      Else
        _employeeno = CType(o, Integer?)
      End If

    End If

  End Sub

  ''' <summary>
  ''' Only the three stored columns are written. Null keys appear as Nothing rather than DBNull, and
  ''' _FromDictionary reads Nothing back as Nothing.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

    Dim Dict As New Dictionary(Of String, Object)(3)

		Dict("tillempno") = _tillempno
    Dict("tillno") = _tillno
    Dict("employeeno") = _employeeno
    Return Dict

  End Function

  ''' <summary>
  ''' colidx maps column names to reader ordinals. A column absent from it leaves its field
  ''' untouched, so a result set holding only some columns fills only those fields. GetInt32 expects
  ''' each column to hold a 32-bit integer.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))

    Dim ordinal As Integer = Nothing

    If colidx.TryGetValue("tillempno", ordinal) Then
      If reader.IsDBNull(ordinal) Then
        _tillempno = Nothing
      Else
        _tillempno = reader.GetInt32(ordinal)
      End If
    End If

    If colidx.TryGetValue("tillno", ordinal) Then
      If reader.IsDBNull(ordinal) Then
                _tillno = Nothing
      Else
                _tillno = CType(reader.GetInt32(ordinal), Global.System.Nullable(Of Integer))
      End If
    End If

    If colidx.TryGetValue("employeeno", ordinal) Then
      If reader.IsDBNull(ordinal) Then
                _employeeno = Nothing
      Else
                _employeeno = CType(reader.GetInt32(ordinal), Global.System.Nullable(Of Integer))
      End If
    End If

  End Sub

#End Region    
End Class
End Namespace
