' Adds to the generated customer group record, whose groups form a tree through parentno. It
' provides a cached breadcrumb display text, lookups scoped to a parent, and a transport ID built
' from the whole ancestor chain. display_text is filled on load when empty and rebuilt before each
' modified save or by Maintenance.
Imports melredor.DD
Imports melredor.Misc
Imports Newtonsoft.Json


Namespace Customer
Public Class Dbgroups
    Inherits melredor.DD.Customer.Dbgroups
    Implements AppCore.IDisplayText
    Implements ITransportable


    ''' <summary>
    ''' Walks up the parents recursively, loading each one, and joins descriptions with '&gt;'. For
    ''' example, Paint under top-level Hardware gives Hardware&gt;Paint.
    ''' </summary>
    Public Shared Function _display(l As Dbgroups) As String
        If l.parentno Is Nothing Then Return l.description
        l.loadParent(False, False)
        Return _display(l.Parent) & ">" & l.description
    End Function

    Public ReadOnly Property DisplayText() As String Implements AppCore.IDisplayText.DisplayText
        Get
            Return display_text
        End Get
    End Property

    ''' <summary>
    ''' Filters on case-insensitive description plus parentno, and returns the first match or
    ''' Nothing.
    ''' </summary>
    Public Shared Function findByName(ByVal ddx As MelreDorContext, name As String, Optional ByVal parentno As Integer? = Nothing) As Dbgroups
        AssertIsNotNothingOrEmptyString(name)
        Dim q As New MelreDorQuery(Of Dbgroups)(ddx)
        q.addWhereStringInsensitive("description", name)
        q.AddWhere("parentno", parentno)
        q.Run()
        If q.List.Count = 0 Then Return Nothing
        Return q.List(0)
    End Function

    ''' <summary>
    ''' Creates and saves the group under the given parent only when findByName finds none.
    ''' </summary>
    Public Shared Function forName(ByVal ddx As MelreDorContext, name As String, Optional ByVal parentno As Integer? = Nothing) As Dbgroups
        AssertIsNotNothingOrEmptyString(name)
        Dim z As Dbgroups = findByName(ddx, name, parentno)
        If z Is Nothing Then
            z = New Dbgroups()
            z.description = name
            z.parentno = parentno
            ddx.BeginSave(False, False, Nothing, Nothing)
            ddx.Save(z)
            ddx.EndSave(False)
        End If
        Return z
    End Function

    Private Sub Dbgroups_AfterLoad() Handles Me.AfterLoad
        ' On load this only fills an empty cache; stored text is kept as loaded.
        If String.IsNullOrEmpty(Me.display_text) Then Me.display_text = _display(Me)
    End Sub

    Private Sub Dbgroups_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        Me.display_text = _display(Me)
    End Sub

    ''' <summary>
    ''' Recomputes every group's display text and saves them all in one batch.
    ''' </summary>
    Public Shared Sub Maintenance(ByVal ddx As MelreDorContext)
        Dim l = ddx.All(Of Dbgroups)()
        ddx.BeginSave(False, False, Nothing, Nothing)
        For Each z In l
            z.display_text = _display(z)
            ddx.Save(z)
        Next
        ddx.EndSave(False)
    End Sub

    Public Function TransportID() As String Implements ITransportable.TransportID
        ' The ID is recursive: Paint under Hardware encodes Paint plus Hardware's own compound ID,
        ' whose parent part is Nothing.
        Return TransportableHelper.CompoundIDBuild(Me.description, If(Me.parentno Is Nothing, Nothing, Me.Parent.TransportID()))
    End Function

    Public Function GetLocalIDByTransportID(ByVal ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim l As List(Of String) = TransportableHelper.CompoundIDParse(id)
        ' The variable parent holds this level's own description, and nextid holds the encoded
        ' parent chain, or Nothing at the top.
        Dim parent As String = l(0)
        Dim nextid As String = l(1)
        If nextid Is Nothing Then
            Dim one As Dbgroups = Dbgroups.findByName(ddx, parent)
            If one Is Nothing Then Return Nothing
            Return one.groupno
        End If
        ' The parent chain is resolved to its groupno first, and then the name is looked up under
        ' it. Any level that cannot be resolved makes the whole result Nothing.
        Dim parentlookup = GetLocalIDByTransportID(ddx, nextid)
        If parentlookup Is Nothing Then Return Nothing
        Dim two As Dbgroups = Dbgroups.findByName(ddx, parent, DirectCast(parentlookup, Integer?))
        If two Is Nothing Then Return Nothing
        Return two.groupno
    End Function
End Class
End Namespace
