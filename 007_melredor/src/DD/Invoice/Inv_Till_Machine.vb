' Maps one INV_TILL_MACHINE row, keyed by tillmachineno, that ties a till (tillno) to a computer
' client (machineno), both as nullable keys. Setting either link routes the value through
' PropertyModify, turns 0 into Nothing, can verify through _ddx that the target row exists,
' forgets the cached related object and raises PropertyHasChanged. The Inv_Tillno and
' C_Computerclients objects load lazily on first access when __AutoLoad is set, or come from
' loadTill/loadMachine and setTill/setMachine, which keep object and key consistent. Dictionary
' and data-reader loading fill the backing fields directly without those steps.
Imports melredor.DD.Common
Imports Newtonsoft.Json

Namespace DD.Invoice
<Serializable(), System.Runtime.Serialization.DataContract()> _
Public Class Inv_Till_Machine
    Inherits DDbase


   <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides ReadOnly Property __table() As String
       Get
           Return "INV_TILL_MACHINE"
       End Get
	End Property


''' <summary>
''' Base-class access to the key goes through tillmachineno, so the value must convert with CInt and
''' the normal change tracking runs.
''' </summary>
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides Property __primarykey() As Object
	  Get
          Return tillmachineno
	  End Get
		Set(ByVal value As Object)
			tillmachineno = CInt(value)
		End Set
	End Property

<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __pkcolname() As String
	Get
		Return "tillmachineno"
	End Get
End Property

Public ReadOnly Property tillmachineno_NiceID() As String
  Get
    Return tillmachineno.ToString()
  End Get
End Property

Private _tillmachineno As Integer

    ''' <summary>
    ''' PrimaryKey DBMS Data Type: int Nullable: False
    ''' </summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property tillmachineno() As Integer
	Get
		Return _tillmachineno
	End Get
	Set(ByVal value As Integer)

		Dim changed As Boolean = False

        ' The value returned by PropertyModify replaces the argument before comparison, so a hook
        ' there decides what is stored.
        Dim rvalue As Object = Me.PropertyModify("tillmachineno", value)
        value = CInt(rvalue)

		' Nothing is marked changed when the new key equals the old one, so no notification fires.
		If Not _tillmachineno = value Then
			changed = True
		End If


		If changed Then
            _tillmachineno = value

			PropertyHasChanged("tillmachineno")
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

		' Zero counts as no till: tillno = 0 stores Nothing. A Nothing argument makes the
		' comparison Nothing, which If treats as False, so it stays Nothing.
		If value = 0 Then value = Nothing

        Dim rvalue As Object = Me.PropertyModify("tillno", value)
        value = CType(rvalue, Integer?)

		' Change test for a nullable key: Nothing to Nothing is unchanged, Nothing to 3 or 3 to
		' Nothing is a change, and 3 to 3 is unchanged.
		If value Is Nothing Then
            If _tillno IsNot Nothing Then changed = True
		Else
            If Not value.Equals(_tillno) Then changed = True
		End If

		If changed Then

            ' The lookup through _ddx happens only with a context attached, a non-null new key,
            ' the context not loading and __checkForeignExists set; otherwise any key is taken as
            ' is.
            If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso
                Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Inv_Tillno)(value) Then
                Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Inv_Till_Machine]", value))
            End If

      ' The cached till no longer matches the new key, so it is discarded and reloaded on next
      ' access.
      _Till = Nothing
			_tillno  = value
			PropertyHasChanged("tillno")
		End If

	End Set

End Property

Private _Till As Inv_Tillno = Nothing

	<System.ComponentModel.Browsable(True)> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Till() As Inv_Tillno
		Get
			' A null tillno returns Nothing at once, without loading or throwing.
			if _tillno Is Nothing Then Return Nothing

      If _Till Is Nothing Then
        ' In auto-load mode a missing context makes loadTill exit silently, so this getter may
        ' return Nothing even when tillno has a value.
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
    ''' reload fetches again even when the loaded till matches; cached uses LoadCached instead of
    ''' Load.
    ''' </summary>
    Public Sub loadTill(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

        Dim xdb As MelreDorContext = _ddx

        ' With no context, auto-load mode skips loading and keeps _Till unchanged; otherwise this
        ' is an error.
        If xdb Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadTill")
            End If
        End If

        If Not _tillno Is Nothing Then

            ' Returns early when the loaded till already has the current key and reload is False.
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
    ''' Stores the given till and takes its key into _tillno, skipping PropertyModify and the
    ''' existence check. Example: _tillno = 4 with nothing loaded, and a till keyed 4 is cached with
    ''' no notification; a till keyed 9 moves _tillno to 9 and notifies.
    ''' </summary>
    Public Sub setTill(ByVal ob As Inv_Tillno)

      Dim changed As Boolean
      
      ' Initial changed value: true unless this exact instance is already loaded. The key
      ' comparison below may reset it.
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

      ' Nothing clears the key too, keeping the changed value from above.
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

	
Private _machineno As Integer?

    ''' <summary>
    ''' DBMS Data Type: int Nullable: True
    ''' </summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property machineno() As Integer?
	Get
		Return _machineno
	End Get
	Set(ByVal value As Integer?)

		Dim changed As Boolean = False

		' Zero machineno becomes Nothing, the same rule as tillno.
		If value = 0 Then value = Nothing

        Dim rvalue As Object = Me.PropertyModify("machineno", value)
        value = CType(rvalue, Integer?)

		If value Is Nothing Then
            If _machineno IsNot Nothing Then changed = True
		Else
            If Not value.Equals(_machineno) Then changed = True
		End If

		If changed Then

            ' Same guarded existence check as tillno, against C_Computerclients.
            If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso
                Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Computerclients)(value) Then
                Throw New DatabaseNotFoundException(String.Format("C_COMPUTERCLIENTS #{0} Does Not Exist In Database [Inv_Till_Machine]", value))
            End If

      ' Forgets the machine cached for the previous key.
      _Machine = Nothing
			_machineno  = value
			PropertyHasChanged("machineno")
		End If

	End Set

End Property

Private _Machine As Global.melredor.Common.C_Computerclients = Nothing

	<System.ComponentModel.Browsable(True)> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Machine() As Global.melredor.Common.C_Computerclients
		Get
			' No machine key means Nothing is returned before any lazy load or exception.
			if _machineno Is Nothing Then Return Nothing

      If _Machine Is Nothing Then
        If __AutoLoad Then
          Me.loadMachine()
        Else
          Throw New Exception("Attempted to access Machine before calling loadMachine [C_COMPUTERCLIENTS]")
        End If
      End If
      Return _Machine
		End Get
	End Property

    Public ReadOnly Property machineno_NiceID() As String
        Get
            If machineno Is Nothing Then Return Nothing
            Return machineno.ToString()
        End Get
    End Property

    Public Function isloadedMachine() As Boolean
        If Me._Machine Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    Public Sub unloadMachine()
        Me._Machine = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadTill: reload ignores the match check and cached selects LoadCached.
    ''' </summary>
    Public Sub loadMachine(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

        Dim xdb As MelreDorContext = _ddx

        If xdb Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadMachine")
            End If
        End If

        If Not _machineno Is Nothing Then

            If Not Me._Machine Is Nothing AndAlso Not reload AndAlso Me._Machine IsNot Nothing AndAlso Me._Machine.__primarykey = _machineno Then Exit Sub

            If cached Then
                Me._Machine = xdb.LoadCached(Of Global.melredor.Common.C_Computerclients)(_machineno)
            Else
                Me._Machine = xdb.Load(Of Global.melredor.Common.C_Computerclients)(_machineno)
            End If

        Else
            Me._Machine = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Mirrors setTill. The machine's key becomes machineno, and a change is raised when it differs
    ''' from the stored key.
    ''' </summary>
    Public Sub setMachine(ByVal ob As Global.melredor.Common.C_Computerclients)

      Dim changed As Boolean
      
      If isloadedMachine() Then
        If Not Me.Machine Is ob Then
          changed = True
        Else
          changed = False
        End If
      Else
        changed = True
      End If


    
      _Machine = ob

      If ob Is Nothing Then
          _machineno = Nothing
      Else
          If _machineno IsNot Nothing AndAlso _machineno = ob.__primarykey Then
          changed = False
        Else
            _machineno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If 

    
      If changed Then PropertyHasChanged("machineno")

    End Sub

	

Sub New()
		MyBase.New()
		
    End Sub


#Region " Data Dictionary "

  ''' <summary>
  ''' Name-to-type map handed to SanitizeDictionary, including the navigation names Till and Machine
  ''' typed as Integer?. The capacity of 3 is just a starting size, and all five entries fit.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)

    Dim Dict As New Dictionary(Of String, Type)(3)
    
		Dict("tillmachineno") = GetType(Integer)
    Dict("tillno") = GetType(Integer?)
    Dict("Till") = GetType(Integer?)
    Dict("machineno") = GetType(Integer?)
    Dict("Machine") = GetType(Integer?)
    Return Dict

  End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
  End Function

  ''' <summary>
  ''' Writes straight to the backing fields, so PropertyModify, the zero rule, the existence check
  ''' and change notification are all skipped, and cached Till and Machine objects stay as they
  ''' were. Absent keys leave fields as they were.
  ''' </summary>
  Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

    If sanitize Then
        dict = _SanitizeDictionary(dict)
    End If

    Dim o As Object = Nothing

    If dict.TryGetValue("tillmachineno", o) Then
      ' DBNull resets the field; the non-nullable key becomes 0.
      If o Is DBNull.Value Then
        _tillmachineno = Nothing
      Else
        _tillmachineno = CInt(o)
      End If

    End If

    If dict.TryGetValue("tillno", o) Then
      If o Is DBNull.Value Then
        _tillno = Nothing
      Else
        _tillno = CType(o, Integer?)
      End If

    End If

    If dict.TryGetValue("machineno", o) Then
      If o Is DBNull.Value Then
        _machineno = Nothing
      Else
        _machineno = CType(o, Integer?)
      End If

    End If

  End Sub

  ''' <summary>
  ''' Emits only the three stored columns, with null keys as Nothing rather than DBNull, which
  ''' _FromDictionary reads back unchanged.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

    Dim Dict As New Dictionary(Of String, Object)(3)

		Dict("tillmachineno") = _tillmachineno
    Dict("tillno") = _tillno
    Dict("machineno") = _machineno
    Return Dict

  End Function

  ''' <summary>
  ''' Columns are located through colidx by name. Any column not present leaves its field untouched,
  ''' and GetInt32 requires each present column to be a 32-bit integer.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))

    Dim ordinal As Integer = Nothing

    If colidx.TryGetValue("tillmachineno", ordinal) Then
      If reader.IsDBNull(ordinal) Then
        _tillmachineno = Nothing
      Else
        _tillmachineno = reader.GetInt32(ordinal)
      End If
    End If

    If colidx.TryGetValue("tillno", ordinal) Then
      If reader.IsDBNull(ordinal) Then
                _tillno = Nothing
      Else
                _tillno = CType(reader.GetInt32(ordinal), Global.System.Nullable(Of Integer))
      End If
    End If

    If colidx.TryGetValue("machineno", ordinal) Then
      If reader.IsDBNull(ordinal) Then
                _machineno = Nothing
      Else
                _machineno = CType(reader.GetInt32(ordinal), Global.System.Nullable(Of Integer))
      End If
    End If

  End Sub

#End Region    
End Class
End Namespace
