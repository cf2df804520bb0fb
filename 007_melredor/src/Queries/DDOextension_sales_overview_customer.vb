' Loads a read-only sales overview with one row per customer. The query class builds and runs the
' query. The entity class holds one row of twenty columns and supplies its own select and count
' SQL. The entity fills its private fields from a data reader or from a name-to-value dictionary,
' and can write them back out to a dictionary. All of these use the same twenty lowercase column
' names. Property setters raise change notifications only when a value really differs, while the
' two loaders write fields directly and raise none.
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Data
Imports System.Xml.Linq
Imports ServiceStack.Text

Namespace Queries

    ''' <summary>
    ''' Query over sales_overview_customer rows. It takes only a context and adds no query
    ''' parameters of its own, unlike parameterised queries that fill _query_parameters in their
    ''' constructor.
    ''' </summary>
    Public Class sales_overview_customer_qry
        Inherits MelreDorQuery(Of sales_overview_customer)

        Public Sub New(ByVal ddx As MelreDorContext)
            MyBase.New(ddx)

            ' Set in the constructor, so both direct construction and the shared All helper get
            ' the base query's read-only fast mode without the caller asking for it.
            Me._readonly_fast_mode = True

        End Sub

        ''' <summary>
        ''' Convenience entry point that needs only a context. It builds a fresh query each call,
        ''' runs it, and hands back the list that query holds, so two calls never share a list.
        ''' </summary>
        Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of sales_overview_customer)

            Dim q As New sales_overview_customer_qry(ddx)


            ' Run comes first so that List is read only after the query has executed.
            q.Run()

            Return q.List
        End Function


    End Class

    ''' <summary>
    ''' One result row. Each public column property is a serialized, overridable DataMember backed
    ''' by a private field, while the double-underscore members are marked IgnoreDataMember and stay
    ''' out of serialized output.
    ''' </summary>
    Public Class sales_overview_customer
        Inherits DDBaseGeneric(Of sales_overview_customer)

#Region " Properties "

        ''' <summary>
        ''' Nullable fields keep a database null distinct from any real value. The Boolean and
        ''' Decimal fields further down have no null state, so every loader turns a null into False
        ''' or 0 for them.
        ''' </summary>
        Private _custno As System.Nullable(Of Int32)
        Private _dbcode As System.String
        Private _name As System.String
        Private _aktief As System.Boolean
        Private _dateaccopen As System.Nullable(Of System.DateTime)
        Private _rep_empcode As System.String
        Private _rep_empno As System.Nullable(Of Int32)
        Private _pipelineno As System.Nullable(Of Int32)
        Private _display_text As System.String
        Private _is_won As System.Boolean
        Private _is_lost As System.Boolean
        Private _lastconvo_date As System.Nullable(Of System.DateTime)
        Private _nota As System.String
        Private _firstsalescontact As System.Nullable(Of System.DateTime)
        Private _lastsalescontact As System.Nullable(Of System.DateTime)
        ''' <summary>
        ''' The three day-count fields are plain Decimal, so a missing count and a real count of
        ''' zero hold the same value once loaded.
        ''' </summary>
        Private _daysinpipeline As System.Decimal
        Private _daysbeforepipeline As System.Decimal
        Private _dayssincelastsalescontact As System.Decimal
        Private _status1descr As System.String
        Private _groupdiffdescr As System.String


  ''' <summary>
  ''' Returns the same fixed text on every call and has no setter.
  ''' </summary>
  <Runtime.Serialization.IgnoreDataMember> _
  Public ReadOnly Property __qhash As String
    Get
      Return "76dae8295326097354b9f1082450a300f26117e0"
    End Get
  End Property

  ''' <summary>
  ''' Reports no table name. The rows come only from the custom SQL in the CustomSQL region.
  ''' </summary>
  <Runtime.Serialization.IgnoreDataMember> _
  Public Overrides ReadOnly Property __table As String
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' The getter always returns Nothing and the setter discards whatever is assigned, so no row
  ''' carries a key value.
  ''' </summary>
  <Runtime.Serialization.IgnoreDataMember> _
  Public Overrides Property __primarykey As Object
    Get
      Return Nothing
    End Get
    Set(ByVal Value As Object)
    End Set
  End Property

  <Runtime.Serialization.IgnoreDataMember> _
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return ""
    End Get
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property custno() As System.Nullable(Of Int32)
    Get
      Return _custno
    End Get
    Set(ByVal Value As System.Nullable(Of Int32))
      ' Fires PropertyHasChanged only on a real change. With _custno holding 5, assigning 5 leaves
      ' changed False and nothing fires. Assigning 7, or assigning Nothing while 5 is held, stores
      ' the new value and fires once with "custno".
      Dim changed As Boolean = False

      If Not Value.HasValue Then
        If Me._custno.HasValue Then changed = True
      Else
        ' Value has a value here, so comparing it with a stored empty nullable returns False, and
        ' going from no value to 5 counts as a change.
        If Not Value.Equals(Me._custno) Then changed = True
      End If

      If (changed) = True Then
        Me._custno = Value
        Me.PropertyHasChanged("custno")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property dbcode() As System.String
    Get
      Return _dbcode
    End Get
    Set(ByVal Value As System.String)
      Dim changed As Boolean = False

      If Value Is Nothing Then
        If Me._dbcode IsNot Nothing Then changed = True
      Else
        ' String.Equals compares ordinally and case-sensitively. So "abc" replacing "ABC" is a
        ' change, while an equal string that is a different instance is not.
        If Not Value.Equals(Me._dbcode) Then changed = True
      End If

      If (changed) = True Then
        Me._dbcode = Value
        Me.PropertyHasChanged("dbcode")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property name() As System.String
    Get
      Return _name
    End Get
    Set(ByVal Value As System.String)
      Dim changed As Boolean = False

      If Value Is Nothing Then
        If Me._name IsNot Nothing Then changed = True
      Else
        If Not Value.Equals(Me._name) Then changed = True
      End If

      If (changed) = True Then
        Me._name = Value
        Me.PropertyHasChanged("name")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property aktief() As System.Boolean
    Get
      Return _aktief
    End Get
    Set(ByVal Value As System.Boolean)
      Dim changed As Boolean = False

      ' A plain comparison is enough because a Boolean has no null state. Setting False on a fresh
      ' object fires nothing, since the field already defaults to False.
      If (Me._aktief <> Value) Then changed = True

      If (changed) = True Then
        Me._aktief = Value
        Me.PropertyHasChanged("aktief")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property dateaccopen() As System.Nullable(Of System.DateTime)
    Get
      Return _dateaccopen
    End Get
    Set(ByVal Value As System.Nullable(Of System.DateTime))
      Dim changed As Boolean = False

      If Not Value.HasValue Then
        If Me._dateaccopen.HasValue Then changed = True
      Else
        If Not Value.Equals(Me._dateaccopen) Then changed = True
      End If

      If (changed) = True Then
        Me._dateaccopen = Value
        Me.PropertyHasChanged("dateaccopen")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property rep_empcode() As System.String
    Get
      Return _rep_empcode
    End Get
    Set(ByVal Value As System.String)
      Dim changed As Boolean = False

      If Value Is Nothing Then
        If Me._rep_empcode IsNot Nothing Then changed = True
      Else
        If Not Value.Equals(Me._rep_empcode) Then changed = True
      End If

      If (changed) = True Then
        Me._rep_empcode = Value
        Me.PropertyHasChanged("rep_empcode")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property rep_empno() As System.Nullable(Of Int32)
    Get
      Return _rep_empno
    End Get
    Set(ByVal Value As System.Nullable(Of Int32))
      Dim changed As Boolean = False

      If Not Value.HasValue Then
        If Me._rep_empno.HasValue Then changed = True
      Else
        If Not Value.Equals(Me._rep_empno) Then changed = True
      End If

      If (changed) = True Then
        Me._rep_empno = Value
        Me.PropertyHasChanged("rep_empno")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property pipelineno() As System.Nullable(Of Int32)
    Get
      Return _pipelineno
    End Get
    Set(ByVal Value As System.Nullable(Of Int32))
      Dim changed As Boolean = False

      If Not Value.HasValue Then
        If Me._pipelineno.HasValue Then changed = True
      Else
        If Not Value.Equals(Me._pipelineno) Then changed = True
      End If

      If (changed) = True Then
        Me._pipelineno = Value
        Me.PropertyHasChanged("pipelineno")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property display_text() As System.String
    Get
      Return _display_text
    End Get
    Set(ByVal Value As System.String)
      Dim changed As Boolean = False

      If Value Is Nothing Then
        If Me._display_text IsNot Nothing Then changed = True
      Else
        If Not Value.Equals(Me._display_text) Then changed = True
      End If

      If (changed) = True Then
        Me._display_text = Value
        Me.PropertyHasChanged("display_text")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property is_won() As System.Boolean
    Get
      Return _is_won
    End Get
    Set(ByVal Value As System.Boolean)
      Dim changed As Boolean = False

      If (Me._is_won <> Value) Then changed = True

      If (changed) = True Then
        Me._is_won = Value
        Me.PropertyHasChanged("is_won")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property is_lost() As System.Boolean
    Get
      Return _is_lost
    End Get
    Set(ByVal Value As System.Boolean)
      Dim changed As Boolean = False

      If (Me._is_lost <> Value) Then changed = True

      If (changed) = True Then
        Me._is_lost = Value
        Me.PropertyHasChanged("is_lost")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property lastconvo_date() As System.Nullable(Of System.DateTime)
    Get
      Return _lastconvo_date
    End Get
    Set(ByVal Value As System.Nullable(Of System.DateTime))
      Dim changed As Boolean = False

      If Not Value.HasValue Then
        If Me._lastconvo_date.HasValue Then changed = True
      Else
        If Not Value.Equals(Me._lastconvo_date) Then changed = True
      End If

      If (changed) = True Then
        Me._lastconvo_date = Value
        Me.PropertyHasChanged("lastconvo_date")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property nota() As System.String
    Get
      Return _nota
    End Get
    Set(ByVal Value As System.String)
      Dim changed As Boolean = False

      If Value Is Nothing Then
        If Me._nota IsNot Nothing Then changed = True
      Else
        If Not Value.Equals(Me._nota) Then changed = True
      End If

      If (changed) = True Then
        Me._nota = Value
        Me.PropertyHasChanged("nota")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property firstsalescontact() As System.Nullable(Of System.DateTime)
    Get
      Return _firstsalescontact
    End Get
    Set(ByVal Value As System.Nullable(Of System.DateTime))
      Dim changed As Boolean = False

      If Not Value.HasValue Then
        If Me._firstsalescontact.HasValue Then changed = True
      Else
        If Not Value.Equals(Me._firstsalescontact) Then changed = True
      End If

      If (changed) = True Then
        Me._firstsalescontact = Value
        Me.PropertyHasChanged("firstsalescontact")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property lastsalescontact() As System.Nullable(Of System.DateTime)
    Get
      Return _lastsalescontact
    End Get
    Set(ByVal Value As System.Nullable(Of System.DateTime))
      Dim changed As Boolean = False

      If Not Value.HasValue Then
        If Me._lastsalescontact.HasValue Then changed = True
      Else
        If Not Value.Equals(Me._lastsalescontact) Then changed = True
      End If

      If (changed) = True Then
        Me._lastsalescontact = Value
        Me.PropertyHasChanged("lastsalescontact")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property daysinpipeline() As System.Decimal
    Get
      Return _daysinpipeline
    End Get
    Set(ByVal Value As System.Decimal)
      Dim changed As Boolean = False

      ' Decimal equality ignores scale, so replacing 3.0 with 3.00 is not a change and fires
      ' nothing.
      If (Me._daysinpipeline <> Value) Then changed = True

      If (changed) = True Then
        Me._daysinpipeline = Value
        Me.PropertyHasChanged("daysinpipeline")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property daysbeforepipeline() As System.Decimal
    Get
      Return _daysbeforepipeline
    End Get
    Set(ByVal Value As System.Decimal)
      Dim changed As Boolean = False

      If (Me._daysbeforepipeline <> Value) Then changed = True

      If (changed) = True Then
        Me._daysbeforepipeline = Value
        Me.PropertyHasChanged("daysbeforepipeline")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property dayssincelastsalescontact() As System.Decimal
    Get
      Return _dayssincelastsalescontact
    End Get
    Set(ByVal Value As System.Decimal)
      Dim changed As Boolean = False

      If (Me._dayssincelastsalescontact <> Value) Then changed = True

      If (changed) = True Then
        Me._dayssincelastsalescontact = Value
        Me.PropertyHasChanged("dayssincelastsalescontact")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property status1descr() As System.String
    Get
      Return _status1descr
    End Get
    Set(ByVal Value As System.String)
      Dim changed As Boolean = False

      If Value Is Nothing Then
        If Me._status1descr IsNot Nothing Then changed = True
      Else
        If Not Value.Equals(Me._status1descr) Then changed = True
      End If

      If (changed) = True Then
        Me._status1descr = Value
        Me.PropertyHasChanged("status1descr")
      End If
    End Set
  End Property

  <Runtime.Serialization.DataMember()> _
  Public Overridable Property groupdiffdescr() As System.String
    Get
      Return _groupdiffdescr
    End Get
    Set(ByVal Value As System.String)
      Dim changed As Boolean = False

      If Value Is Nothing Then
        If Me._groupdiffdescr IsNot Nothing Then changed = True
      Else
        If Not Value.Equals(Me._groupdiffdescr) Then changed = True
      End If

      If (changed) = True Then
        Me._groupdiffdescr = Value
        Me.PropertyHasChanged("groupdiffdescr")
      End If
    End Set
  End Property


#End Region

#Region " CustomSQL "


''' <summary>
''' Maps each of the twenty column names to the type its field holds. The capacity of 20 equals the
''' entry count. The keys are the same lowercase names the loaders and _ToDictionary use, so a new
''' column must be added to this map, the field, the property, both loaders, _ToDictionary and both
''' SQL texts.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)

  Dim t As New Dictionary(Of String, Type)(20)

  t("custno") = GetType(System.Nullable(Of Int32))
  t("dbcode") = GetType(System.String)
  t("name") = GetType(System.String)
  t("aktief") = GetType(System.Boolean)
  t("dateaccopen") = GetType(System.Nullable(Of System.DateTime))
  t("rep_empcode") = GetType(System.String)
  t("rep_empno") = GetType(System.Nullable(Of Int32))
  t("pipelineno") = GetType(System.Nullable(Of Int32))
  t("display_text") = GetType(System.String)
  t("is_won") = GetType(System.Boolean)
  t("is_lost") = GetType(System.Boolean)
  t("lastconvo_date") = GetType(System.Nullable(Of System.DateTime))
  t("nota") = GetType(System.String)
  t("firstsalescontact") = GetType(System.Nullable(Of System.DateTime))
  t("lastsalescontact") = GetType(System.Nullable(Of System.DateTime))
  t("daysinpipeline") = GetType(System.Decimal)
  t("daysbeforepipeline") = GetType(System.Decimal)
  t("dayssincelastsalescontact") = GetType(System.Decimal)
  t("status1descr") = GetType(System.String)
  t("groupdiffdescr") = GetType(System.String)

  Return t
End Function

  ''' <summary>
  ''' Loads fields straight from a name-to-value map, bypassing the setters, so no
  ''' PropertyHasChanged fires. A key absent from dict leaves its field untouched, so a partial map
  ''' updates only the columns it carries. DBNull.Value resets a field to an empty nullable,
  ''' Nothing, False or zero, depending on the field's type.
  ''' </summary>
  Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), ByVal Optional sanitize As Boolean = false)

    ' v is reused for every lookup, and each successful TryGetValue overwrites it, so no value
    ' carries from one column into the next.
    Dim v As Object = Nothing

If dict.TryGetValue("custno", v) Then
    If v Is DBNull.Value Then
      Me._custno = New System.Nullable(Of Int32)
    Else
      ' A plain Nothing, rather than DBNull, also reaches this branch and yields an empty
      ' nullable. That is how a null written by _ToDictionary comes back.
      Me._custno = CType(v, System.Nullable(Of Int32))
    End If
End If
If dict.TryGetValue("dbcode", v) Then
    If v Is DBNull.Value Then
      Me._dbcode = Nothing
    Else
      Me._dbcode = CType(v, System.String)
    End If
End If
If dict.TryGetValue("name", v) Then
    If v Is DBNull.Value Then
      Me._name = Nothing
    Else
      Me._name = CType(v, System.String)
    End If
End If
If dict.TryGetValue("aktief", v) Then
    If v Is DBNull.Value Then
      ' A null flag becomes False, so aktief cannot hold an unknown state after loading.
      Me._aktief = False
    Else
      Me._aktief = CType(v, System.Boolean)
    End If
End If
If dict.TryGetValue("dateaccopen", v) Then
    If v Is DBNull.Value Then
      Me._dateaccopen = New System.Nullable(Of System.DateTime)
    Else
      Me._dateaccopen = CType(v, System.Nullable(Of System.DateTime))
    End If
End If
If dict.TryGetValue("rep_empcode", v) Then
    If v Is DBNull.Value Then
      Me._rep_empcode = Nothing
    Else
      Me._rep_empcode = CType(v, System.String)
    End If
End If
If dict.TryGetValue("rep_empno", v) Then
    If v Is DBNull.Value Then
      Me._rep_empno = New System.Nullable(Of Int32)
    Else
      Me._rep_empno = CType(v, System.Nullable(Of Int32))
    End If
End If
If dict.TryGetValue("pipelineno", v) Then
    If v Is DBNull.Value Then
      Me._pipelineno = New System.Nullable(Of Int32)
    Else
      Me._pipelineno = CType(v, System.Nullable(Of Int32))
    End If
End If
If dict.TryGetValue("display_text", v) Then
    If v Is DBNull.Value Then
      Me._display_text = Nothing
    Else
      Me._display_text = CType(v, System.String)
    End If
End If
If dict.TryGetValue("is_won", v) Then
    If v Is DBNull.Value Then
      Me._is_won = False
    Else
      Me._is_won = CType(v, System.Boolean)
    End If
End If
If dict.TryGetValue("is_lost", v) Then
    If v Is DBNull.Value Then
      Me._is_lost = False
    Else
      Me._is_lost = CType(v, System.Boolean)
    End If
End If
If dict.TryGetValue("lastconvo_date", v) Then
    If v Is DBNull.Value Then
      Me._lastconvo_date = New System.Nullable(Of System.DateTime)
    Else
      Me._lastconvo_date = CType(v, System.Nullable(Of System.DateTime))
    End If
End If
If dict.TryGetValue("nota", v) Then
    If v Is DBNull.Value Then
      Me._nota = Nothing
    Else
      Me._nota = CType(v, System.String)
    End If
End If
If dict.TryGetValue("firstsalescontact", v) Then
    If v Is DBNull.Value Then
      Me._firstsalescontact = New System.Nullable(Of System.DateTime)
    Else
      Me._firstsalescontact = CType(v, System.Nullable(Of System.DateTime))
    End If
End If
If dict.TryGetValue("lastsalescontact", v) Then
    If v Is DBNull.Value Then
      Me._lastsalescontact = New System.Nullable(Of System.DateTime)
    Else
      Me._lastsalescontact = CType(v, System.Nullable(Of System.DateTime))
    End If
End If
If dict.TryGetValue("daysinpipeline", v) Then
    If v Is DBNull.Value Then
      ' New Decimal is zero, so a null day count reads back as 0, the same as a genuine zero-day
      ' span.
      Me._daysinpipeline = New System.Decimal
    Else
      Me._daysinpipeline = CType(v, System.Decimal)
    End If
End If
If dict.TryGetValue("daysbeforepipeline", v) Then
    If v Is DBNull.Value Then
      Me._daysbeforepipeline = New System.Decimal
    Else
      Me._daysbeforepipeline = CType(v, System.Decimal)
    End If
End If
If dict.TryGetValue("dayssincelastsalescontact", v) Then
    If v Is DBNull.Value Then
      Me._dayssincelastsalescontact = New System.Decimal
    Else
      Me._dayssincelastsalescontact = CType(v, System.Decimal)
    End If
End If
If dict.TryGetValue("status1descr", v) Then
    If v Is DBNull.Value Then
      Me._status1descr = Nothing
    Else
      Me._status1descr = CType(v, System.String)
    End If
End If
If dict.TryGetValue("groupdiffdescr", v) Then
    If v Is DBNull.Value Then
      Me._groupdiffdescr = Nothing
    Else
      Me._groupdiffdescr = CType(v, System.String)
    End If
End If

  End Sub

  ''' <summary>
  ''' Writes every field under its lowercase key, giving twenty entries that match the preset
  ''' capacity. Feeding this map back into _FromDictionary restores every field, because all twenty
  ''' keys are present.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

    Dim t = New Dictionary(Of String, Object)(20)

' An empty nullable boxes to Nothing, not DBNull.Value. On reload it therefore takes the CType
' branch in _FromDictionary, which turns it back into an empty nullable.
t("custno") = Me._custno
t("dbcode") = Me._dbcode
t("name") = Me._name
t("aktief") = Me._aktief
t("dateaccopen") = Me._dateaccopen
t("rep_empcode") = Me._rep_empcode
t("rep_empno") = Me._rep_empno
t("pipelineno") = Me._pipelineno
t("display_text") = Me._display_text
t("is_won") = Me._is_won
t("is_lost") = Me._is_lost
t("lastconvo_date") = Me._lastconvo_date
t("nota") = Me._nota
t("firstsalescontact") = Me._firstsalescontact
t("lastsalescontact") = Me._lastsalescontact
t("daysinpipeline") = Me._daysinpipeline
t("daysbeforepipeline") = Me._daysbeforepipeline
t("dayssincelastsalescontact") = Me._dayssincelastsalescontact
t("status1descr") = Me._status1descr
t("groupdiffdescr") = Me._groupdiffdescr

    Return t
  End Function

  ''' <summary>
  ''' Fills fields from the reader's current row, using colidx to turn each column name into an
  ''' ordinal. Names missing from colidx are skipped and keep their old value. Each typed getter
  ''' reads a single provider type, so changing a column's type in the SQL means changing its getter
  ''' here as well.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader,ByVal colidx As Dictionary(Of String, Int32))

    Dim i As Int32 = 0

    ' i is reused for every column. IsDBNull is checked before the typed read because the typed
    ' getters return plain values that cannot carry a database null.
    If colidx.TryGetValue("custno", i) Then
    If reader.IsDBNull(i) Then
      Me._custno = New System.Nullable(Of Int32)
    Else
      ' GetInt32 returns a plain Integer, and CType wraps it into a nullable that has a value.
      Me._custno = CType(reader.GetInt32(i), System.Nullable(Of Int32))
    End If
    End If
    If colidx.TryGetValue("dbcode", i) Then
    If reader.IsDBNull(i) Then
      Me._dbcode = Nothing
    Else
      Me._dbcode = reader.GetString(i)
    End If
    End If
    If colidx.TryGetValue("name", i) Then
    If reader.IsDBNull(i) Then
      Me._name = Nothing
    Else
      Me._name = reader.GetString(i)
    End If
    End If
    If colidx.TryGetValue("aktief", i) Then
    If reader.IsDBNull(i) Then
      ' Assigning 0 to a Boolean field gives False, which matches the DBNull branch in
      ' _FromDictionary.
      Me._aktief = 0
    Else
      Me._aktief = reader.GetBoolean(i)
    End If
    End If
    If colidx.TryGetValue("dateaccopen", i) Then
    If reader.IsDBNull(i) Then
      Me._dateaccopen = New System.Nullable(Of System.DateTime)
    Else
      Me._dateaccopen = CType(reader.GetDateTime(i), System.Nullable(Of System.DateTime))
    End If
    End If
    If colidx.TryGetValue("rep_empcode", i) Then
    If reader.IsDBNull(i) Then
      Me._rep_empcode = Nothing
    Else
      Me._rep_empcode = reader.GetString(i)
    End If
    End If
    If colidx.TryGetValue("rep_empno", i) Then
    If reader.IsDBNull(i) Then
      Me._rep_empno = New System.Nullable(Of Int32)
    Else
      Me._rep_empno = CType(reader.GetInt32(i), System.Nullable(Of Int32))
    End If
    End If
    If colidx.TryGetValue("pipelineno", i) Then
    If reader.IsDBNull(i) Then
      Me._pipelineno = New System.Nullable(Of Int32)
    Else
      Me._pipelineno = CType(reader.GetInt32(i), System.Nullable(Of Int32))
    End If
    End If
    If colidx.TryGetValue("display_text", i) Then
    If reader.IsDBNull(i) Then
      Me._display_text = Nothing
    Else
      Me._display_text = reader.GetString(i)
    End If
    End If
    If colidx.TryGetValue("is_won", i) Then
    If reader.IsDBNull(i) Then
      Me._is_won = 0
    Else
      Me._is_won = reader.GetBoolean(i)
    End If
    End If
    If colidx.TryGetValue("is_lost", i) Then
    If reader.IsDBNull(i) Then
      Me._is_lost = 0
    Else
      Me._is_lost = reader.GetBoolean(i)
    End If
    End If
    If colidx.TryGetValue("lastconvo_date", i) Then
    If reader.IsDBNull(i) Then
      Me._lastconvo_date = New System.Nullable(Of System.DateTime)
    Else
      Me._lastconvo_date = CType(reader.GetDateTime(i), System.Nullable(Of System.DateTime))
    End If
    End If
    If colidx.TryGetValue("nota", i) Then
    If reader.IsDBNull(i) Then
      Me._nota = Nothing
    Else
      Me._nota = reader.GetString(i)
    End If
    End If
    If colidx.TryGetValue("firstsalescontact", i) Then
    If reader.IsDBNull(i) Then
      Me._firstsalescontact = New System.Nullable(Of System.DateTime)
    Else
      Me._firstsalescontact = CType(reader.GetDateTime(i), System.Nullable(Of System.DateTime))
    End If
    End If
    If colidx.TryGetValue("lastsalescontact", i) Then
    If reader.IsDBNull(i) Then
      Me._lastsalescontact = New System.Nullable(Of System.DateTime)
    Else
      Me._lastsalescontact = CType(reader.GetDateTime(i), System.Nullable(Of System.DateTime))
    End If
    End If
    If colidx.TryGetValue("daysinpipeline", i) Then
    If reader.IsDBNull(i) Then
      ' Nothing assigned to a Decimal is zero, so DaysInPipeline ends up 0 both for a null and for
      ' a same-day span.
      Me._daysinpipeline = Nothing
    Else
      Me._daysinpipeline = reader.GetDecimal(i)
    End If
    End If
    If colidx.TryGetValue("daysbeforepipeline", i) Then
    If reader.IsDBNull(i) Then
      Me._daysbeforepipeline = Nothing
    Else
      Me._daysbeforepipeline = reader.GetDecimal(i)
    End If
    End If
    If colidx.TryGetValue("dayssincelastsalescontact", i) Then
    If reader.IsDBNull(i) Then
      Me._dayssincelastsalescontact = Nothing
    Else
      Me._dayssincelastsalescontact = reader.GetDecimal(i)
    End If
    End If
    If colidx.TryGetValue("status1descr", i) Then
    If reader.IsDBNull(i) Then
      Me._status1descr = Nothing
    Else
      Me._status1descr = reader.GetString(i)
    End If
    End If
    If colidx.TryGetValue("groupdiffdescr", i) Then
    If reader.IsDBNull(i) Then
      Me._groupdiffdescr = Nothing
    Else
      Me._groupdiffdescr = reader.GetString(i)
    End If
    End If

  End Sub


 ''' <summary>
 ''' Yields one row per DBMASTER customer whose PIPELINENO matches a DBSALESPIPELINE row. The inner
 ''' join drops customers with no matching pipeline row. Every other source is a left join, so a
 ''' customer with no conversations, no representative, no status or no group still appears, with
 ''' those columns null.
 ''' </summary>
 <Runtime.Serialization.IgnoreDataMember> _
Public Overrides ReadOnly Property __SQL_Select_All As String
 Get
 ' Each conversation join picks one DBCONVERSATIONS row per customer by CONVERSATIONSNO, not by
 ' date. lastconvo takes the highest number of any kind, lastpipeconvo the highest with a non-null
 ' PIPELINE_STAGE, and firstpipeconvo the lowest such. For example, pipeline conversations dated
 ' the 3rd and the 13th give DaysInPipeline 10. With no pipeline conversation, both pipeline joins
 ' miss and all three day columns are null.
 Dim x As XElement = <sql><![CDATA[SELECT
  dbmaster.custno,
  DBMASTER.DBCODE, 
  dbmaster.name,
  DBMASTER.AKTIEF,
  DBMASTER.DATEACCOPEN,  
  emprep.EMPCODE as rep_empcode,
  emprep.EMPNO as rep_empno,
  DBSALESPIPELINE.PIPELINENO,
  DBSALESPIPELINE.DISPLAY_TEXT,
  DBSALESPIPELINE.IS_WON,
  DBSALESPIPELINE.IS_LOST,
  lastconvo.CONVERSATIONDATE as lastconvo_date,
  lastconvo.NOTA,                           
  firstpipeconvo.CONVERSATIONDATE as FirstSalesContact,
  lastpipeconvo.CONVERSATIONDATE as LastSalesContact,
  datediff(day from firstpipeconvo.CONVERSATIONDATE to lastpipeconvo.CONVERSATIONDATE)  as DaysInPipeline,
  datediff(day from DBMASTER.DATEACCOPEN to firstpipeconvo.CONVERSATIONDATE) as DaysBeforePipeline,
  datediff(day from lastpipeconvo.CONVERSATIONDATE to CURRENT_DATE ) as DaysSinceLastSalesContact,
  DBSTATUS1.DESCRIPTION as status1descr,
  DBGROUPDIFFERENTIATION.DESCRIPTION as groupdiffdescr    
FROM
  DBMASTER
  INNER JOIN DBSALESPIPELINE ON DBMASTER.PIPELINENO = DBSALESPIPELINE.PIPELINENO
  left join DBCONVERSATIONS as lastconvo on lastconvo.CONVERSATIONSNO = (select max(CONVERSATIONSNO) from DBCONVERSATIONS where CUSTNO=dbmaster.custno)
  left join DBCONVERSATIONS as lastpipeconvo on lastpipeconvo.CONVERSATIONSNO = (select max(CONVERSATIONSNO) from DBCONVERSATIONS where CUSTNO=dbmaster.custno and DBCONVERSATIONS.PIPELINE_STAGE is not null)
  left join DBCONVERSATIONS as firstpipeconvo on firstpipeconvo.CONVERSATIONSNO = (select min(CONVERSATIONSNO) from DBCONVERSATIONS where CUSTNO=dbmaster.custno and DBCONVERSATIONS.PIPELINE_STAGE is not null)
  left join EMPLOYEES as emprep on emprep.empno = DBMASTER.REP_EMPNO
  left join DBSTATUS1 on DBSTATUS1.STATUSNO=dbmaster.STATUSNO1
  left join DBGROUPDIFFERENTIATION on DBGROUPDIFFERENTIATION.GROUPDIFNO = DBMASTER.GROUPDIFNO
 ]]></sql>
' XElement.Value returns the CDATA text with its line breaks and without the enclosing sql tags.
' The XML literal lets the SQL span many lines inside VB code.
Return x.Value
 End Get
 End Property

 ''' <summary>
 ''' Counts the rows the select returns by wrapping an identical copy of that statement as a derived
 ''' table. The two texts must be edited together, or the count stops matching the row list.
 ''' </summary>
 <Runtime.Serialization.IgnoreDataMember>  _
Public Overrides ReadOnly Property __SQL_Count_All As String
 Get
 ' The copied select is closed by the parenthesis just before the end of the CDATA section, and
 ' that derived table carries no alias.
 Dim x As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  dbmaster.custno,
  DBMASTER.DBCODE, 
  dbmaster.name,
  DBMASTER.AKTIEF,
  DBMASTER.DATEACCOPEN,  
  emprep.EMPCODE as rep_empcode,
  emprep.EMPNO as rep_empno,
  DBSALESPIPELINE.PIPELINENO,
  DBSALESPIPELINE.DISPLAY_TEXT,
  DBSALESPIPELINE.IS_WON,
  DBSALESPIPELINE.IS_LOST,
  lastconvo.CONVERSATIONDATE as lastconvo_date,
  lastconvo.NOTA,                           
  firstpipeconvo.CONVERSATIONDATE as FirstSalesContact,
  lastpipeconvo.CONVERSATIONDATE as LastSalesContact,
  datediff(day from firstpipeconvo.CONVERSATIONDATE to lastpipeconvo.CONVERSATIONDATE)  as DaysInPipeline,
  datediff(day from DBMASTER.DATEACCOPEN to firstpipeconvo.CONVERSATIONDATE) as DaysBeforePipeline,
  datediff(day from lastpipeconvo.CONVERSATIONDATE to CURRENT_DATE ) as DaysSinceLastSalesContact,
  DBSTATUS1.DESCRIPTION as status1descr,
  DBGROUPDIFFERENTIATION.DESCRIPTION as groupdiffdescr    
FROM
  DBMASTER
  INNER JOIN DBSALESPIPELINE ON DBMASTER.PIPELINENO = DBSALESPIPELINE.PIPELINENO
  left join DBCONVERSATIONS as lastconvo on lastconvo.CONVERSATIONSNO = (select max(CONVERSATIONSNO) from DBCONVERSATIONS where CUSTNO=dbmaster.custno)
  left join DBCONVERSATIONS as lastpipeconvo on lastpipeconvo.CONVERSATIONSNO = (select max(CONVERSATIONSNO) from DBCONVERSATIONS where CUSTNO=dbmaster.custno and DBCONVERSATIONS.PIPELINE_STAGE is not null)
  left join DBCONVERSATIONS as firstpipeconvo on firstpipeconvo.CONVERSATIONSNO = (select min(CONVERSATIONSNO) from DBCONVERSATIONS where CUSTNO=dbmaster.custno and DBCONVERSATIONS.PIPELINE_STAGE is not null)
  left join EMPLOYEES as emprep on emprep.empno = DBMASTER.REP_EMPNO
  left join DBSTATUS1 on DBSTATUS1.STATUSNO=dbmaster.STATUSNO1
  left join DBGROUPDIFFERENTIATION on DBGROUPDIFFERENTIATION.GROUPDIFNO = DBMASTER.GROUPDIFNO
 )]]></sql>
' As in the select property, Value strips the sql wrapper and leaves only the statement text.
Return x.Value
 End Get
 End Property

#End Region

End Class

End Namespace
