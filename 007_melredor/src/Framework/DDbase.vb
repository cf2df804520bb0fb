Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

''' <summary>
''' Members every record shares, usable without knowing the record's type.
''' </summary>
Public Interface IDDbase
    Property __primarykey As Object
End Interface

''' <summary>
''' Base of every record class: one row of __table keyed by __pkcolname. MelreDorContext fills it
''' through _FromSQLReader, snapshots it through _ToDictionary into _fromDB, and raises the
''' load/save/delete events through the __fire_event_ methods.
''' </summary>
<Serializable()>
<DataContract()>
Public MustInherit Class DDbase
    Implements INotifyPropertyChanged
    Implements IDataErrorInfo
    Implements IDisposable
    Implements IDDbase

#Region "Table contract"

    <IgnoreDataMember()>
    Public MustOverride ReadOnly Property __table As String

    <IgnoreDataMember()>
    Public MustOverride Property __primarykey As Object Implements IDDbase.__primarykey

    <IgnoreDataMember()>
    Public MustOverride ReadOnly Property __pkcolname As String

    ''' <summary>
    ''' Query rows without a table override this with their own select.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property __SQL_Select_All As String
        Get
            Return String.Format("SELECT * FROM {0}", __table)
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overridable ReadOnly Property __SQL_Count_All As String
        Get
            Return String.Format("SELECT COUNT(*) FROM {0}", __table)
        End Get
    End Property

    Public MustOverride Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

    Public MustOverride Function _ToDictionary() As Dictionary(Of String, Object)

    ''' <summary>
    ''' Default for records that do not read the reader themselves: the row goes through
    ''' _FromDictionary, keyed by the lower-case column names of colidx, with DBNull as Nothing.
    ''' </summary>
    Public Overridable Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim row As New Dictionary(Of String, Object)(colidx.Count)
        For Each kv In colidx
            Dim v As Object = reader.GetValue(kv.Value)
            If v Is DBNull.Value Then v = Nothing
            row(kv.Key) = v
        Next
        _FromDictionary(row)
    End Sub

    ''' <summary>
    ''' Converts each listed field's value to the field's type: JSON numbers (Int64, Double) to the
    ''' column's numeric type, text to dates, DBNull and empty text to Nothing. Keys not listed are
    ''' kept as they are, so callers may read their own extra keys afterwards.
    ''' </summary>
    Public Shared Function SanitizeDictionary(fields As Dictionary(Of String, Type), dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)(dict.Count)
        For Each kv In dict
            Dim ft As Type = Nothing
            If fields.TryGetValue(kv.Key, ft) Then
                result(kv.Key) = SanitizeValue(ft, kv.Value)
            Else
                result(kv.Key) = kv.Value
            End If
        Next
        Return result
    End Function

    Private Shared Function SanitizeValue(ft As Type, value As Object) As Object
        If value Is Nothing OrElse value Is DBNull.Value Then Return Nothing
        Dim target As Type = If(Nullable.GetUnderlyingType(ft), ft)
        If TypeOf value Is Linq.JToken Then value = CType(value, Linq.JToken).ToObject(Of Object)()
        If value Is Nothing Then Return Nothing
        If target.IsInstanceOfType(value) Then Return value
        If TypeOf value Is String Then
            Dim s As String = CStr(value)
            If s.Length = 0 Then Return Nothing
            If target Is GetType(Date) Then Return Date.Parse(s, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
            If target Is GetType(Byte()) Then Return Convert.FromBase64String(s)
            If target Is GetType(Boolean) AndAlso (s = "0" OrElse s = "1") Then Return s = "1"
            If target Is GetType(Guid) Then Return Guid.Parse(s)
        End If
        If target.IsEnum Then Return [Enum].ToObject(target, value)
        Return Convert.ChangeType(value, target, CultureInfo.InvariantCulture)
    End Function

#End Region

#Region "State"

    ''' <summary>
    ''' The context that last loaded or saved this record.
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore(), NonSerialized()>
    Public _ddx As MelreDorContext

    ''' <summary>
    ''' Set while the fields are filled from the database or a dictionary.
    ''' </summary>
    ''' <summary>
    ''' Binds a new record to its context; business classes add their defaults in their own Init.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
    End Sub

    <IgnoreDataMember(), JsonIgnore()>
    Public __LoadingMode As Boolean = False

    ''' <summary>
    ''' Column snapshot taken at load and save; Nothing for a record not yet stored.
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore()>
    Public _fromDB As Dictionary(Of String, Object)

    <IgnoreDataMember(), JsonIgnore()>
    Public __forceInsert As Boolean = False

    <IgnoreDataMember(), JsonIgnore()>
    Public __Deleted As Boolean = False

    ''' <summary>
    ''' Relation getters load their record on first access while this is set, and throw otherwise.
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore(), Browsable(False)>
    Public Property __AutoLoad As Boolean = True

    ''' <summary>
    ''' Foreign-key setters check that the target row exists while this is set.
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore()>
    Public __checkForeignExists As Boolean = True

    <IgnoreDataMember(), JsonIgnore()>
    Public __setLocked As Boolean = False

    ''' <summary>
    ''' True until the record has been stored (no snapshot, key Nothing or zero).
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore()>
    Public ReadOnly Property _IsNewRecord As Boolean
        Get
            If _fromDB IsNot Nothing Then Return False
            Dim pk As Object = __primarykey
            If pk Is Nothing Then Return True
            If TypeOf pk Is Integer OrElse TypeOf pk Is Long Then Return CLng(pk) = 0
            Return False
        End Get
    End Property

#End Region

#Region "Property change notification"

    <NonSerialized()>
    Private _suspendPropertyChange As Integer = 0

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Hook every setter calls before it stores a value; returns the value to store.
    ''' </summary>
    Protected Overridable Function PropertyModify(propName As String, ByRef value As Object) As Object
        Return value
    End Function

    ''' <summary>
    ''' Raises PropertyChanged with the lower-case name unless notifications are suspended or the
    ''' record is in loading mode.
    ''' </summary>
    Public Sub PropertyHasChanged(Optional propName As String = "NotSet")
        If _suspendPropertyChange > 0 OrElse __LoadingMode Then Return
        propName = propName.ToLowerInvariant
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub SuspendPropertyChangeEvent()
        _suspendPropertyChange += 1
    End Sub

    Public Sub ResumePropertyChangeEvent()
        If _suspendPropertyChange > 0 Then _suspendPropertyChange -= 1
    End Sub

    ''' <summary>
    ''' Notifies that the whole record changed.
    ''' </summary>
    Public Sub __Changed()
        Me.PropertyHasChanged("")
    End Sub

#End Region

#Region "Validation errors (IDataErrorInfo)"

    ''' <summary>
    ''' Last validation message of the record.
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore()>
    Public _error As String

    ''' <summary>
    ''' Index of the detail line that failed validation, if any.
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore()>
    Public _errdetailidx As Integer?

    <NonSerialized()>
    Private _columnErrors As Dictionary(Of String, String)

    ''' <summary>
    ''' Records a message for one column ("" for the whole record). The first message also becomes
    ''' the record's Error.
    ''' </summary>
    Public Sub SetColumnError(colname As String, message As String)
        If _columnErrors Is Nothing Then _columnErrors = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If colname Is Nothing Then colname = ""
        _columnErrors(colname) = message
        If String.IsNullOrEmpty(_error) Then _error = message
    End Sub

    Public Sub ClearErrors()
        _error = Nothing
        _errdetailidx = Nothing
        _columnErrors = Nothing
    End Sub

    <IgnoreDataMember(), JsonIgnore(), Browsable(False)>
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return _error
        End Get
    End Property

    ''' <summary>
    ''' The record's message and its columns' messages, each once, on one line.
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore(), Browsable(False)>
    Public ReadOnly Property ErrorAllOneLine As String
        Get
            Dim msgs As New List(Of String)
            If Not String.IsNullOrEmpty(_error) Then msgs.Add(_error)
            If _columnErrors IsNot Nothing Then msgs.AddRange(_columnErrors.Values.Where(Function(m) Not String.IsNullOrEmpty(m) AndAlso Not msgs.Contains(m)))
            Return String.Join("; ", msgs).Replace(vbCr, " ").Replace(vbLf, " ")
        End Get
    End Property

    Private ReadOnly Property ColumnError(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim msg As String = Nothing
            If _columnErrors IsNot Nothing AndAlso columnName IsNot Nothing Then _columnErrors.TryGetValue(columnName, msg)
            Return If(msg, "")
        End Get
    End Property

#End Region

#Region "Events"

    Public Event AfterLoad()
    Public Event BeforeSave()
    Public Event ModifiedBeforeSave()
    Public Event AfterSave()
    Public Event AfterInsert()
    Public Event ModifiedAfterSave()
    Public Event BeforeDelete()
    Public Event AfterDelete()

    Public Sub __fire_event_AfterLoad()
        RaiseEvent AfterLoad()
    End Sub

    Public Sub __fire_event_BeforeSave()
        RaiseEvent BeforeSave()
    End Sub

    Public Sub __fire_event_ModifiedBeforeSave()
        RaiseEvent ModifiedBeforeSave()
    End Sub

    Public Sub __fire_event_AfterSave()
        RaiseEvent AfterSave()
    End Sub

    Public Sub __fire_event_AfterInsert()
        RaiseEvent AfterInsert()
    End Sub

    Public Sub __fire_event_ModifiedAfterSave()
        RaiseEvent ModifiedAfterSave()
    End Sub

    Public Sub __fire_event_BeforeDelete()
        RaiseEvent BeforeDelete()
    End Sub

    Public Sub __fire_event_AfterDelete()
        RaiseEvent AfterDelete()
    End Sub

#End Region

#Region "Transport between databases"

    ''' <summary>
    ''' Makes a dictionary exported from another database loadable here: the key column is removed,
    ''' and so is each column holding another record's key where the dictionary also names that
    ''' record by a column of its own (stcode, barcode, unit_name), since the caller finds that
    ''' record itself. The other records' keys the export wrote (VAT type, warehouses) are kept.
    ''' </summary>
    Public Function _PrepareExternalDictionary(d As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)(d)
        If __pkcolname IsNot Nothing Then result.Remove(__pkcolname.ToLowerInvariant)
        Dim own As Dictionary(Of String, Object) = _ToDictionary()
        For Each rel In TransportRelations(Me.GetType)
            Dim target As Dictionary(Of String, Object) = CType(Activator.CreateInstance(rel.Target.PropertyType), DDbase)._ToDictionary
            If d.Keys.Any(Function(k) target.ContainsKey(k) AndAlso Not own.ContainsKey(k)) Then result.Remove(rel.Column)
        Next
        Return result
    End Function

    Public Shared Function TransportDictionary(Of T As DDbase)(ob As T) As Dictionary(Of String, Object)
        Return TransportDictionary(CType(ob, DDbase))
    End Function

    ''' <summary>
    ''' The record's columns without its key; each column that points at a transportable record
    ''' also gets "[column.tid]" with that record's TransportID.
    ''' </summary>
    Public Shared Function TransportDictionary(ob As DDbase) As Dictionary(Of String, Object)
        Dim d As Dictionary(Of String, Object) = ob._ToDictionary
        If ob.__pkcolname IsNot Nothing Then d.Remove(ob.__pkcolname.ToLowerInvariant)
        For Each rel In TransportRelations(ob.GetType)
            If Not GetType(ITransportable).IsAssignableFrom(rel.Target.PropertyType) Then Continue For
            Dim v As Object = Nothing
            If Not d.TryGetValue(rel.Column, v) OrElse v Is Nothing Then Continue For
            Dim target As ITransportable = CType(rel.Target.GetValue(ob, Nothing), ITransportable)
            If target IsNot Nothing Then d(String.Format("[{0}.tid]", rel.Column)) = target.TransportID
        Next
        Return d
    End Function

    Public Shared Sub BaseLoadFromTransportableDictionary(Of T As DDbase)(ob As T, d As Dictionary(Of String, Object))
        BaseLoadFromTransportableDictionary(CType(ob, DDbase), d)
    End Sub

    ''' <summary>
    ''' Reverse of TransportDictionary: the columns are set without the foreign keys of the other
    ''' database, and each "[column.tid]" is turned into this database's key of that record.
    ''' </summary>
    Public Shared Sub BaseLoadFromTransportableDictionary(ob As DDbase, d As Dictionary(Of String, Object))
        Dim local As Dictionary(Of String, Object) = ob._PrepareExternalDictionary(d)
        For Each rel In TransportRelations(ob.GetType)
            local.Remove(rel.Column)
            Dim tid As Object = Nothing
            If Not d.TryGetValue(String.Format("[{0}.tid]", rel.Column), tid) OrElse tid Is Nothing Then Continue For
            Dim finder As ITransportable = CType(Activator.CreateInstance(rel.Target.PropertyType), ITransportable)
            local(rel.Column) = finder.GetLocalIDByTransportID(ob._ddx, CStr(tid))
        Next
        Dim wasLoading As Boolean = ob.__LoadingMode
        ob.__LoadingMode = True
        ob._FromDictionary(local, True)
        ob.__LoadingMode = wasLoading
    End Sub

    Public Shared Function TransportableIDBuilder(parts As IEnumerable(Of Object)) As String
        Return JsonConvert.SerializeObject(parts)
    End Function

    Public Shared Function TransportableIDReader(id As String) As List(Of Object)
        Return JsonConvert.DeserializeObject(Of List(Of Object))(id)
    End Function

    Private Class TransportRelation
        Public Column As String
        Public Target As Reflection.PropertyInfo
    End Class

    Private Shared ReadOnly _relations As New Concurrent.ConcurrentDictionary(Of Type, List(Of TransportRelation))

    ''' <summary>
    ''' Finds the record's relations: each set{Name}(record) method with a {Name} property of the
    ''' same record type. The column it writes is found once per type by calling it on a blank
    ''' instance with a target whose key is a marker value.
    ''' </summary>
    Private Shared Function TransportRelations(t As Type) As List(Of TransportRelation)
        Return _relations.GetOrAdd(t, Function(tp)
                                          Const marker As Integer = 917364251
                                          Dim found As New List(Of TransportRelation)
                                          For Each m In tp.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                                              If Not m.Name.StartsWith("set", StringComparison.OrdinalIgnoreCase) OrElse m.GetParameters.Length <> 1 Then Continue For
                                              Dim pt As Type = m.GetParameters(0).ParameterType
                                              If Not GetType(DDbase).IsAssignableFrom(pt) OrElse pt.IsAbstract Then Continue For
                                              Dim prop = tp.GetProperties().FirstOrDefault(Function(p) String.Equals(p.Name, m.Name.Substring(3), StringComparison.OrdinalIgnoreCase) AndAlso p.PropertyType Is pt)
                                              If prop Is Nothing Then Continue For
                                              Try
                                                  Dim blank As DDbase = CType(Activator.CreateInstance(tp), DDbase)
                                                  Dim target As DDbase = CType(Activator.CreateInstance(pt), DDbase)
                                                  blank.SuspendPropertyChangeEvent()
                                                  target.SuspendPropertyChangeEvent()
                                                  target.__LoadingMode = True
                                                  target.__primarykey = marker
                                                  blank.__LoadingMode = True
                                                  m.Invoke(blank, New Object() {target})
                                                  For Each kv In blank._ToDictionary
                                                      If kv.Value IsNot Nothing AndAlso Not String.Equals(kv.Key, blank.__pkcolname, StringComparison.OrdinalIgnoreCase) AndAlso kv.Value.Equals(marker) Then
                                                          found.Add(New TransportRelation With {.Column = kv.Key, .Target = prop})
                                                      End If
                                                  Next
                                              Catch ex As Exception
                                              End Try
                                          Next
                                          Return found
                                      End Function)
    End Function

#End Region

    ''' <summary>
    ''' Releases the record's link to its context.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        _ddx = Nothing
    End Sub

End Class
