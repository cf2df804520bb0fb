' Keeps the detail rows of one master in a bindable list that must be marked loaded, by NewMaster,
' Load, __LoadInto or _FromDictionaryList, before Count, Item or Add may be used. Load queries
' rows whose foreign-key column equals the master's primary key and hands them to __LoadInto,
' which attaches each row to the master. Save and DeleteItem push changes through the context
' passed in. The _loading flag lets loaders add rows before the list is marked loaded and keeps
' ItemAddedOrRemoved quiet while rows are added. Each row's save, delete and modified-before-save
' events are re-raised from the list.
Imports System.ComponentModel

Public Class MelreDorDetailBindingList(Of Tmaster As DDbase, Tdetail As {DDbase, IDetailObject(Of Tmaster), New})
    Inherits BindingList(Of Tdetail)

    Private properties As PropertyDescriptorCollection

    Protected _loaded As Boolean = False
    Private _fkcolname As String
    Private _loading As Boolean = False
    Private _orderby As String

    ''' <summary>
    ''' Held weakly so this list does not keep its master alive; _master yields Nothing once the
    ''' master has been collected.
    ''' </summary>
    Private _masterref As WeakReference
    Public ReadOnly Property _master As Tmaster
        Get
            If _masterref.IsAlive = True Then
                Return _masterref.Target
            Else
                Return Nothing
            End If
        End Get
    End Property


    Public Event ItemAfterDeleted(ddx As MelreDorContext, itm As Tdetail)
    Public Event AfterSaveOrDelete()
    Public Event ItemAddedOrRemoved()
    ''' <summary>
    ''' This Event is filed anytime that a loader of this  type of anything is reloaded and items from the database overwrite the variable
    ''' </summary>
    ''' <remarks></remarks>
    Public Event AfterLoad()
    Public Event ItemChanged()
    Public Event ModifiedBeforeSave()

    Public Sub New(fkcolname As String, masterob As Tmaster, Optional orderby As String = Nothing)
        _fkcolname = fkcolname
        _masterref = New WeakReference(masterob)
        _orderby = orderby
        properties = TypeDescriptor.GetProperties(GetType(Tdetail), New System.Attribute() {New BrowsableAttribute(True)}).Sort
    End Sub

    ''' <summary>
    ''' Saves every row through the master's own context.
    ''' </summary>
    Private Sub master_Detail_AfterInsert()
        Save(_master._ddx)
    End Sub

    Public Function asList() As List(Of Tdetail)
        Return Me.ToList
    End Function

    '----LOADER METHODS
    Public Function Copy() As MelreDorDetailBindingList(Of Tmaster, Tdetail)
        ' The copy shares this list's row objects and master, and is marked loaded before the adds
        ' so its Add check passes; each add also hooks the row's events on the copy.
        Dim dd As New MelreDorDetailBindingList(Of Tmaster, Tdetail)(_fkcolname, Me._master, _orderby)
        dd._loaded = True
        Dim detail As Tdetail
        For Each detail In Me
            dd.Add(detail)
        Next
        Return dd
    End Function

    Public Sub NewMaster()
        ' Lets a list for a new master take rows without a database load; calling it a second time
        ' throws.
        If _loaded = True Then Throw New Exception("MelreDorDetailBindingList already initialized")
        _loaded = True
    End Sub

    Public ReadOnly Property IsLoaded() As Boolean
        Get
            Return _loaded
        End Get
    End Property

    ''' <summary>
    ''' To be used by loaders in special circumstances
    ''' </summary>
    ''' <param name="l"></param>
    ''' <remarks></remarks>
    Public Sub __LoadInto(l As IList(Of Tdetail))
        ' _loading is set first so the adds below pass the Add check before _loaded is set and
        ' raise no ItemAddedOrRemoved per row.
        _loading = True
        Me.Clear()
        Dim loader As Tdetail
        For Each loader In l
            loader.__LoadingMode = True
            loader.setParent(_master)
            loader.__LoadingMode = False
            Me.Add(loader)
        Next
        _loaded = True
        _loading = False
    End Sub

    Public Sub Unload()
        ' Afterwards Count and Item throw until Load or NewMaster, and the next Load queries the
        ' database again.
        _loading = True
        Me.Clear()
        _loaded = False
        _loading = False
    End Sub

    Public Overridable Sub Load(Optional ddx As MelreDorContext = Nothing, Optional reload As Boolean = False)
        ' Returning during a load stops a handler that reacts to rows being added from starting a
        ' second load.
        If _loading = True Then Exit Sub
        If ddx Is Nothing Then
            ddx = _master._ddx
        End If
        ' Without reload, an already loaded list is left as is, so unsaved edits in memory
        ' survive; reload replaces every row from the database.
        If _loaded = False OrElse reload = True Then
            Dim q As MelreDorQuery(Of Tdetail) = New MelreDorQuery(Of Tdetail)(ddx)
            ' Example: with fkcolname "parentno" and a master whose primary key is 42, only rows
            ' whose parentno is 42 are fetched.
            q.AddWhere(_fkcolname, _master.__primarykey)
            If _orderby IsNot Nothing Then q.AddOrderBy(_orderby)
            q.Run()
            __LoadInto(q.List)
            RaiseEvent AfterLoad()
        End If
    End Sub
    Public Overridable Sub Save(ddx As MelreDorContext)
        ' An unloaded list writes nothing rather than loading first.
        If _loaded = False Then Exit Sub
        Dim detail As Tdetail

        For Each detail In Me
            detail._ddx = ddx
            ' Each row is re-attached to the current master before ddx.Save, so rows added in
            ' memory are saved under this master.
            detail.setParent(_master)
            ddx.Save(detail)
        Next

    End Sub

    Public Sub DeleteItem(ddx As MelreDorContext, ob As Tdetail)
        ' The database delete comes first; if it throws, the row stays in the list and
        ' ItemAfterDeleted is not raised.
        ddx.Delete(ob)
        Me.Remove(ob)
        RaiseEvent ItemAfterDeleted(ddx, ob)
    End Sub


    Public Sub RemoveFromEnd(Optional ddx As MelreDorContext = Nothing)


        If ddx Is Nothing Then
            ddx = _master._ddx
        End If

        ' This Count is the overload that throws when the list is not loaded, so an unloaded list
        ' throws here instead of returning.
        If Me.Count = 0 Then Exit Sub
        Dim ob As Tdetail = Me.Item(Me.Count - 1)
        DeleteItem(ddx, ob)
    End Sub

    
    Public ReadOnly Property IsEmpty As Boolean
        Get
            ' _loaded is checked first so an unloaded list reports empty instead of reaching
            ' Count, which would throw.
            If _loaded = False Then Return True
            If Count = 0 Then Return True
            Return False
        End Get
    End Property

    Public Overloads ReadOnly Property Count As Integer
        Get
            If _loaded = False Then Throw New Exception("Need to call Newmaster or Load")
            Return MyBase.Count
        End Get
    End Property

    Public Overloads Sub Add(ob As Tdetail)
        ' Adding is allowed while _loading even before _loaded is set, which __LoadInto relies on
        ' for a first load.
        If _loaded = False And _loading = False Then Throw New Exception("Need to call Newmaster or Load")
        MyBase.Add(ob)
    End Sub

    Public Sub DeleteAll(ddx As MelreDorContext)
        ' The rows are copied out first because DeleteItem removes from this list, and removing
        ' while enumerating it would throw.
        Dim lst As List(Of Tdetail) = New List(Of Tdetail)
        Dim detail As Tdetail
        For Each detail In Me
            lst.Add(detail)
        Next

        For Each detail In lst
            DeleteItem(ddx, detail)
        Next

    End Sub

    Public Overloads Property Item(index As Integer) As Tdetail
        Get
            If _loaded = False Then Throw New Exception("Need to call Newmaster or Load")
            Return MyBase.Item(index)
        End Get
        Set(value As Tdetail)
            If _loaded = False Then Throw New Exception("Need to call Newmaster or Load")
            MyBase.Item(index) = value
        End Set
    End Property


    ''' <summary>
    ''' Creates a MelreDor BindingList from the items.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DDBindingList As MelreDorBindingList(Of Tdetail)
        Get
            ' A new list is built on every read, holding the same row objects; adding to or
            ' removing from it does not change this list.
            Dim bl As New MelreDorBindingList(Of Tdetail)
            Dim i As Tdetail
            For Each i In Me
                bl.Add(i)
            Next
            Return bl
        End Get
    End Property


    ''' <summary>
    ''' Gets an object from its primary key
    ''' </summary>
    ''' <param name="pk"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObByPK(pk As Object) As Tdetail
        Dim ob As Tdetail
        For Each ob In Me
            ' Because pk is Object, this = is late-bound and compares values, so an Integer 5
            ' matches a Long 5; the first match wins and Nothing is returned when none matches.
            If ob.__primarykey = pk Then
                Return ob
            End If
        Next
        Return Nothing
    End Function

    Private Sub MelreDorDetailBindingList_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles Me.ListChanged
        Dim d As Tdetail

        If e.ListChangedType = ListChangedType.ItemChanged Then
            RaiseEvent ItemChanged()
        End If


        If e.ListChangedType = ListChangedType.ItemAdded Then
            ' The row is unhooked before its handlers are added, so a row added more than once
            ' never gets duplicate handlers.
            d = MyBase.Item(e.NewIndex)
            If _loading = False Then RaiseEvent ItemAddedOrRemoved()
            UnhookItem(d)
            AddHandler d.AfterSave, AddressOf DD_AfterSaveOrDelete
            AddHandler d.AfterDelete, AddressOf DD_AfterSaveOrDelete

            AddHandler d.ModifiedBeforeSave, AddressOf d_modifiedbeforesave
        ElseIf e.ListChangedType = ListChangedType.ItemDeleted Then
            ' ItemDeleted raises ItemAddedOrRemoved whatever _loading is, unlike ItemAdded.
            RaiseEvent ItemAddedOrRemoved()
        End If

    End Sub

    Private Sub DD_AfterSaveOrDelete()
        RaiseEvent AfterSaveOrDelete()
    End Sub

    Private Sub d_modifiedbeforesave() 
        RaiseEvent ModifiedBeforeSave()
    End Sub

    Private Sub UnhookItem(d As Tdetail)
        RemoveHandler d.AfterSave, AddressOf DD_AfterSaveOrDelete
        RemoveHandler d.AfterDelete, AddressOf DD_AfterSaveOrDelete
        RemoveHandler d.ModifiedBeforeSave, AddressOf d_modifiedbeforesave
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        ' The same row object can appear in the list more than once, so its handlers are removed
        ' only when no copy of it remains.
        Dim d As Tdetail = MyBase.Item(index)
        MyBase.RemoveItem(index)
        ' AfterDelete stays hooked: after DeleteItem inside a caller's transaction it fires at
        ' the outer EndSave, once the row has left the list.
        If Not Me.Contains(d) Then
            RemoveHandler d.AfterSave, AddressOf DD_AfterSaveOrDelete
            RemoveHandler d.ModifiedBeforeSave, AddressOf d_modifiedbeforesave
        End If
    End Sub

    Protected Overrides Sub ClearItems()
        Dim d As Tdetail
        ' All three handlers, AfterDelete included, are removed before the base clears; this runs
        ' for the Clear calls in __LoadInto, Unload and _FromDictionaryList.
        For Each d In Me
            UnhookItem(d)
        Next
        MyBase.ClearItems()
    End Sub

    Public Function _ToDictionaryList() As List(Of Dictionary(Of String, Object))
        ' One dictionary per row in list order; the enumeration does not check _loaded, so an
        ' unloaded list gives an empty result instead of throwing.
        Dim recds As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
        Dim d As Tdetail
        For Each d In Me
            recds.Add(d._ToDictionary)
        Next
        Return recds
    End Function

    Public Sub _FromDictionaryList(ByVal source As List(Of Dictionary(Of String, Object)))
        ' An unloaded list is marked loaded through NewMaster; a loaded one is cleared, discarding
        ' its current rows.
        If _loaded = False Then
            Me.NewMaster()
        Else
            Me.Clear()
        End If
        _loading = True
        For Each x As Dictionary(Of String, Object) In source

            ' Each new row takes the master's context and is filled with property-change
            ' notification suspended, then added while _loading is set, so no ItemAddedOrRemoved
            ' is raised per row.
            Dim NewObj As Tdetail = Activator.CreateInstance(Of Tdetail)()
            NewObj._ddx = Me._master._ddx

            'suppress the PropertyChangeNotification
            NewObj.SuspendPropertyChangeEvent()

            NewObj._FromDictionary(x, True)

            'Resume   PropertyChange Notification
            NewObj.ResumePropertyChangeEvent()
            Me.Add(NewObj)
        Next
        _loading = False
    End Sub

End Class
