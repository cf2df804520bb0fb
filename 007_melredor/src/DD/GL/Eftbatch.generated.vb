' Maps one row of GL_EFT_BATCH_DETAIL, keyed by eftbatchdetailno, holding an amount and two
' optional foreign keys, eftbatchno and custno, each paired with a lazily loaded related object
' (Gl_Eft_Batch and Dbmaster). Property setters pass each value through PropertyModify, compare
' the result with the stored field and call PropertyHasChanged only on a real change. The
' foreign-key setters can also check the referenced row through the _ddx context. Related objects
' are fetched through _ddx by the load methods, or on first access when __AutoLoad is set, and are
' dropped whenever their key changes. _FromDictionary, _ToDictionary and _FromSQLReader move
' values straight into or out of the backing fields, bypassing all setter logic.
Imports System
Imports MelredorDAL
Imports melredor.DD.GL
Imports melredor.DD
Imports melredor.DD.Customer
Imports melredor.GL
Imports melredor.Customer
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports ServiceStack.Text

Namespace DD.GL
  <Serializable()> _
  <DataContract()> _
  Public Class Gl_Eft_Batch_Detail
    Inherits DDbase

    ''' <summary>
    ''' Primary key value; it becomes 0 when _FromDictionary or _FromSQLReader meets a DBNull for
    ''' it.
    ''' </summary>
    Private _eftbatchdetailno As Integer
    ''' <summary>
    ''' Foreign key to GL_EFT_BATCH, where Nothing means no batch; _Eftbatch caches the object
    ''' loaded for this key and is reset to Nothing whenever the setter changes the key.
    ''' </summary>
    Private _eftbatchno As System.Nullable(Of Integer)
    Private _Eftbatch As melredor.GL.Gl_Eft_Batch = Nothing
    Private _custno As System.Nullable(Of Integer)
    Private _Cust As melredor.Customer.Dbmaster = Nothing
    Private _amount As Decimal

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
      Get
        Return "GL_EFT_BATCH_DETAIL"
      End Get
    End Property

    ''' <summary>
    ''' Reads and writes go through the eftbatchdetailno property, so setting the key here also runs
    ''' PropertyModify and change notification.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
      Get
        Return eftbatchdetailno
      End Get
      Set(ByVal value As Object)
        eftbatchdetailno = value
      End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
      Get
        Return "eftbatchdetailno"
      End Get
    End Property

    Public ReadOnly Property eftbatchdetailno_NiceID() As String
      Get
        Return eftbatchdetailno.ToString
      End Get
    End Property

    <DataMember()> _
     Public Overridable Property eftbatchdetailno() As Integer
      Get
        Return _eftbatchdetailno
      End Get
      Set(ByVal value As Integer)
        Dim changed As Boolean = False
        ' The stored value and the change test both use whatever PropertyModify returns, not the
        ' raw argument.
        value = Me.PropertyModify("eftbatchdetailno", value)

        If Not Me._eftbatchdetailno = value Then changed = True
        If changed Then
          Me._eftbatchdetailno = value
          Me.PropertyHasChanged("eftbatchdetailno")
        End If
      End Set
    End Property

    <DataMember()> _
    Public Overridable Property eftbatchno() As System.Nullable(Of Integer)
      Get
        Return _eftbatchno
      End Get
      Set(ByVal value As System.Nullable(Of Integer))
        Dim changed As Boolean = False
        ' Zero counts as no batch: setting 0 stores Nothing, and if the field was already Nothing
        ' that is no change, so no event is raised.
        If value = 0 Then value = Nothing
        value = Me.PropertyModify("eftbatchno", value)

        If value Is Nothing Then
          If Not Me._eftbatchno Is Nothing Then changed = True
        ElseIf Not value.Equals(Me._eftbatchno) Then
          changed = True
        End If
        If changed Then
          ' The existence query runs only when a context is attached, the new key is not Nothing,
          ' the context is not loading and __checkForeignExists is set; in every other case any
          ' key is accepted without a lookup.
          If Not Me._ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not Me._ddx._loading And __checkForeignExists) AndAlso Not Me._ddx.Exists(Of melredor.GL.Gl_Eft_Batch)(value) Then
            Throw New DatabaseNotFoundException(String.Format("GL_EFT_BATCH #{0} Does Not Exist In Database [Gl_Eft_Batch_Detail]", value))
          End If
          ' Dropping the cached batch before storing the new key makes the next Eftbatch access
          ' load the row for the new key instead of returning the old object.
          Me._Eftbatch = Nothing
          Me._eftbatchno = value
          Me.PropertyHasChanged("eftbatchno")
        End If
      End Set
    End Property

    <IgnoreDataMember()> _
      <JsonIgnore()> _
       <Browsable(True)> _
    Public Overridable ReadOnly Property Eftbatch As melredor.GL.Gl_Eft_Batch
      Get
        ' With no key the getter returns Nothing without touching the context. With a key but
        ' nothing cached, it either loads on demand under __AutoLoad or throws, so callers without
        ' auto-load must call loadEftbatch first.
        If Not _eftbatchno.HasValue Then Return Nothing
        If Me._Eftbatch Is Nothing Then
          If __AutoLoad Then
            Call Me.loadEftbatch()
          Else
            Throw New Exception("Attempted to access Eftbatch before calling loadEftbatch [" & "GL_EFT_BATCH" & "]")
          End If
        End If
        Return Me._Eftbatch
      End Get
    End Property

    Public ReadOnly Property eftbatchno_NiceID() As String
      Get
        If Not eftbatchno.HasValue Then Return Nothing
        Return eftbatchno.ToString
      End Get
    End Property
    Public Function isloadedEftbatch() As Boolean
      If Me._Eftbatch Is Nothing Then Return False
      Return True
    End Function
    Public Sub unloadEftbatch()
      Me._Eftbatch = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when an object is cached; cached selects ddx.LoadCached
    ''' instead of ddx.Load. Without a context this returns quietly under __AutoLoad, which leaves
    ''' Eftbatch returning Nothing, and throws otherwise.
    ''' </summary>
    Public Sub loadEftbatch(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
      Dim ddx As MelreDorContext = _ddx
      If ddx Is Nothing Then
        If __AutoLoad Then Return
        Throw New Exception("_ddx DataContext not set - loadEftbatch")
      End If
      If Not _eftbatchno.HasValue Then
        Me._Eftbatch = Nothing
        Return
      End If
      ' Without reload, a cached object whose primary key equals _eftbatchno is kept; a cached
      ' object for a different key is replaced by a new load.
      If (Not Me._Eftbatch Is Nothing) Then
        If Not reload Then
          If Me._Eftbatch Is Nothing OrElse Me._Eftbatch.__primarykey = _eftbatchno Then Exit Sub
        End If
      End If
      If cached Then
        Me._Eftbatch = ddx.LoadCached(Of melredor.GL.Gl_Eft_Batch)(Me._eftbatchno)
      Else
        Me._Eftbatch = ddx.Load(Of melredor.GL.Gl_Eft_Batch)(Me._eftbatchno)
      End If
    End Sub
    ''' <summary>
    ''' Sets the object and its key together without calling the eftbatchno setter, so neither
    ''' PropertyModify nor the existence check runs. Passing Nothing clears both the object and the
    ''' key and always raises the change event.
    ''' </summary>
    Public Sub setEftbatch(ByVal ob As melredor.GL.Gl_Eft_Batch)
      Dim changed As Boolean
      If isloadedEftbatch() Then
        If Not Me.Eftbatch Is ob Then changed = True
      Else
        changed = True
      End If

      Me._Eftbatch = ob

      If ob Is Nothing Then
        _eftbatchno = Nothing
      Else
        ' Example: with _eftbatchno = 7 and ob carrying primary key 7, changed is reset to False
        ' even if a different instance was swapped in, so no event fires; with ob key 9 the key
        ' becomes 9 and the event fires.
        If (Not _eftbatchno Is Nothing) AndAlso _eftbatchno = ob.__primarykey Then
          changed = False
        Else
          ' Convert.ToInt32 turns the Object-typed primary key into the Integer the key field
          ' holds.
          Me._eftbatchno = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      End If
      If changed Then Me.PropertyHasChanged("eftbatchno")
    End Sub


    <DataMember()> _
    Public Overridable Property custno() As System.Nullable(Of Integer)
      Get
        Return _custno
      End Get
      Set(ByVal value As System.Nullable(Of Integer))
        Dim changed As Boolean = False
        ' As with eftbatchno, 0 is stored as Nothing, and a non-null customer key is checked
        ' against DBMASTER only when a context is attached, not loading, and __checkForeignExists
        ' is set.
        If value = 0 Then value = Nothing
        value = Me.PropertyModify("custno", value)

        If value Is Nothing Then
          If Not Me._custno Is Nothing Then changed = True
        ElseIf Not value.Equals(Me._custno) Then
          changed = True
        End If
        If changed Then
          If Not Me._ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not Me._ddx._loading And __checkForeignExists) AndAlso Not Me._ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
            Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Gl_Eft_Batch_Detail]", value))
          End If
          Me._Cust = Nothing
          Me._custno = value
          Me.PropertyHasChanged("custno")
        End If
      End Set
    End Property

     <IgnoreDataMember()> _
      <JsonIgnore()> _
       <Browsable(True)> _
    Public Overridable ReadOnly Property Cust As melredor.Customer.Dbmaster
      Get
        If Not _custno.HasValue Then Return Nothing
        If Me._Cust Is Nothing Then
          If __AutoLoad Then
            Call Me.loadCust()
          Else
            Throw New Exception("Attempted to access Cust before calling loadCust [" & "DBMASTER" & "]")
          End If
        End If
        Return Me._Cust
      End Get
    End Property

    Public ReadOnly Property custno_NiceID() As String
      Get
        If Not custno.HasValue Then Return Nothing
        Return custno.ToString
      End Get
    End Property
    Public Function isloadedCust() As Boolean
      If Me._Cust Is Nothing Then Return False
      Return True
    End Function
    Public Sub unloadCust()
      Me._Cust = Nothing
    End Sub
    ''' <summary>
    ''' Follows the same reload, cached and missing-context rules as loadEftbatch, fetching a
    ''' Dbmaster by _custno.
    ''' </summary>
    Public Sub loadCust(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
      Dim ddx As MelreDorContext = _ddx
      If ddx Is Nothing Then
        If __AutoLoad Then Return
        Throw New Exception("_ddx DataContext not set - loadCust")
      End If
      If Not _custno.HasValue Then
        Me._Cust = Nothing
        Return
      End If
      If (Not Me._Cust Is Nothing) Then
        If Not reload Then
          If Me._Cust Is Nothing OrElse Me._Cust.__primarykey = _custno Then Exit Sub
        End If
      End If
      If cached Then
        Me._Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(Me._custno)
      Else
        Me._Cust = ddx.Load(Of melredor.Customer.Dbmaster)(Me._custno)
      End If
    End Sub
    ''' <summary>
    ''' Same contract as setEftbatch: it writes _Cust and _custno directly, and it raises the custno
    ''' event only when the key differs or ob is Nothing.
    ''' </summary>
    Public Sub setCust(ByVal ob As melredor.Customer.Dbmaster)
      Dim changed As Boolean
      If isloadedCust() Then
        If Not Me.Cust Is ob Then changed = True
      Else
        changed = True
      End If

      Me._Cust = ob

      If ob Is Nothing Then
        _custno = Nothing
      Else
        If (Not _custno Is Nothing) AndAlso _custno = ob.__primarykey Then
          changed = False
        Else
          Me._custno = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      End If
      If changed Then Me.PropertyHasChanged("custno")
    End Sub


    <DataMember()> _
      Public Overridable Property amount() As Decimal
      Get
        Return _amount
      End Get
      Set(ByVal value As Decimal)
        Dim changed As Boolean = False
        ' Values beyond the bounds returned by Main.MaxValuePrecisionScale(12, 2) and
        ' Main.MinValuePrecisionScale(12, 2) are replaced by those bounds, except while the
        ' attached context is loading, when the value is kept as given.
        If value > Main.MaxValuePrecisionScale(12, 2) Then
          If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
            value = Main.MaxValuePrecisionScale(12, 2)
          End If
        End If
        If value < Main.MinValuePrecisionScale(12, 2) Then
          If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
            value = Main.MinValuePrecisionScale(12, 2)
          End If
        End If

        value = Me.PropertyModify("amount", value)

        If Not Me._amount = value Then changed = True
        If changed Then
          Me._amount = value
          Me.PropertyHasChanged("amount")
        End If
      End Set
    End Property


    ''' <summary>
    ''' Name-to-type map that _SanitizeDictionary hands to DDbase.SanitizeDictionary together with
    ''' the incoming dictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim dict As New Dictionary(Of String, Type)(4)
      dict("eftbatchdetailno") = GetType(Integer)
      dict("eftbatchno") = GetType(System.Nullable(Of Integer))
      dict("Eftbatch") = GetType(System.Nullable(Of Integer))
      dict("custno") = GetType(System.Nullable(Of Integer))
      dict("Cust") = GetType(System.Nullable(Of Integer))
      dict("amount") = GetType(Decimal)

      Return dict
    End Function
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes straight into the backing fields, so PropertyModify, clamping, existence checks and
    ''' change events are all skipped. A cached Eftbatch or Cust is left in place even if its key
    ''' changes here. Keys missing from dict leave their field untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim v As Object = Nothing

      If dict.TryGetValue("eftbatchdetailno", v) Then
        If v Is DBNull.Value Then
          Me._eftbatchdetailno = 0
        Else
          Me._eftbatchdetailno = CType(v, Integer)
        End If
      End If

      If dict.TryGetValue("eftbatchno", v) Then
        If v Is DBNull.Value Then
          Me._eftbatchno = Nothing
        Else
          ' v is converted implicitly to Nullable(Of Integer) on assignment; no zero-to-Nothing
          ' rule applies on this path.
          Me._eftbatchno = v
        End If
      End If

      If dict.TryGetValue("custno", v) Then
        If v Is DBNull.Value Then
          Me._custno = Nothing
        Else
          Me._custno = v
        End If
      End If

      If dict.TryGetValue("amount", v) Then
        If v Is DBNull.Value Then
          ' Assigning Nothing to a Decimal yields 0, so a DBNull amount reads back as 0.
          Me._amount = Nothing
        Else
          Me._amount = CType(v, Decimal)
        End If
      End If

    End Sub

    ''' <summary>
    ''' Only the four column fields are emitted, never the related objects, and a key with no value
    ''' is boxed as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim dict As New Dictionary(Of String, Object)(4)

      dict("eftbatchdetailno") = Me._eftbatchdetailno
      dict("eftbatchno") = Me._eftbatchno
      dict("custno") = Me._custno
      dict("amount") = Me._amount

      Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals; a column absent from it is skipped and its
    ''' field keeps its current value.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
      Dim idx As Integer = 0
      If colidx.TryGetValue("eftbatchdetailno", idx) Then
        If reader.IsDBNull(idx) Then
          Me._eftbatchdetailno = 0
        Else
          Me._eftbatchdetailno = reader.GetInt32(idx)
        End If
      End If

      If colidx.TryGetValue("eftbatchno", idx) Then
        If reader.IsDBNull(idx) Then
          Me._eftbatchno = Nothing
        Else
          Me._eftbatchno = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("custno", idx) Then
        If reader.IsDBNull(idx) Then
          Me._custno = Nothing
        Else
          Me._custno = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("amount", idx) Then
        If reader.IsDBNull(idx) Then
          Me._amount = Nothing
        Else
          ' Only the upper bound is applied here, through Math.Min, and because the field is set
          ' directly no setter logic or event runs.
          Me._amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
        End If
      End If
    End Sub
  End Class
End Namespace
