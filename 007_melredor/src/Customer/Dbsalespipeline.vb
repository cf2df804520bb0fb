' Sales-pipeline stages form a tree through parentno, and each stage holds its own Children detail
' list. A stage's display_text is its path of descriptions from the root: filled on load if blank,
' recomputed before a modified stage is saved, and rebuilt for every row by Maintenance. Lookups
' find or create a stage by case-insensitive description under a given parent. Transport IDs pair
' the description with the parent's transport ID recursively. Init binds the context and starts
' the Children list as a new master.
Imports DDbase
Imports melredor.utils.ApplicationUtils
Imports AppCore
Imports DataSchema
Imports ddwebservice.Utils

Namespace Customer

Public Class Dbsalespipeline
    Inherits DD.Customer.Dbsalespipeline
    Implements ITransportable, AppCore.IDisplayText, IDetailObject(Of Dbsalespipeline)

    Public Sub New()
        MyBase.New()
        ' Children are tied to this stage through their parentno column.
        Children = New MelreDorDetailBindingList(Of Dbsalespipeline, Dbsalespipeline)("parentno", Me)
    End Sub

    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Children.NewMaster()
    End Sub

    Public WithEvents Children As MelreDorDetailBindingList(Of Dbsalespipeline, Dbsalespipeline)

    ''' <summary>
    ''' Recurses up the parents, loading each one, and joins descriptions with "&gt;". For example,
    ''' "Won" under "Closed" under root "Sales" gives "Sales&gt;Closed&gt;Won".
    ''' </summary>
    Public Shared Function _display(l As Dbsalespipeline) As String
        If l.parentno Is Nothing Then
            Return l.description
        Else
            l.loadParent()
            Return _display(l.Parent) & ">" & l.description
        End If
    End Function

    Public ReadOnly Property DisplayText As String Implements AppCore.IDisplayText.DisplayText
        Get
            Return display_text
        End Get
    End Property

    ''' <summary>
    ''' Adds ordering along the path to the root. For example, 2 under a parent with 5 under a root
    ''' with 1 gives 8.
    ''' </summary>
    Public Shared Function _parentsorter(l As Dbsalespipeline) As Integer
        If l.parentno Is Nothing Then
            Return l.ordering
        Else
            l.loadParent()
            Return _parentsorter(l.Parent) + l.ordering
        End If
    End Function

    ''' <summary>
    ''' Renumbers depth-first. Siblings are sorted by displayorder, each takes the next globalorder
    ''' value, and its children are numbered before the next sibling. ByRef carries the counter
    ''' through the recursion, so starting at 0 the first root gets 1.
    ''' </summary>
    Public Shared Sub _calcorder(l As IList(Of Dbsalespipeline), displayorder As Func(Of Dbsalespipeline, Integer), ByRef globalorder As Integer)
        For Each c In l.OrderBy(displayorder)
            globalorder += 1
            c.ordering = globalorder
            _calcorder(c.Children, displayorder, globalorder)
        Next
    End Sub

    Private Sub Dbsalespipeline_AfterLoad() Handles Me.AfterLoad
        ' Only fills display_text when it is blank, so stored text is kept on load.
        If String.IsNullOrEmpty(display_text) Then display_text = Dbsalespipeline._display(Me)
    End Sub

    Private Sub Dbsalespipeline_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        display_text = Dbsalespipeline._display(Me)
    End Sub

    Public Shared Sub Maintenance(ByVal ddx As MelreDorContext)
        ddx.runSQL("UPDATE Dbsalespipeline SET is_won=0 WHERE is_won is null")
        ddx.runSQL("UPDATE Dbsalespipeline SET is_lost=0 WHERE is_lost is null")
        ' Every stage is resaved with recomputed path text inside one save bracket.
        Dim all = ddx.All(Of Dbsalespipeline)
        ddx.BeginSave()
        For Each j In all
            j.display_text = _display(j)
            ddx.Save(j)
        Next
        ddx.EndSave()
    End Sub

    Public Overloads Sub setParent(ob As Dbsalespipeline) Implements IDetailObject(Of Dbsalespipeline).setParent
        MyBase.setParent(ob)
    End Sub

    ''' <summary>
    ''' Matches the description ignoring case and passes parentno to the filter as given, including
    ''' Nothing. Returns the first match, or Nothing when none is found.
    ''' </summary>
    Public Shared Function findByName(ddx As MelreDorContext, ByVal name As String, Optional ByVal parentno As Integer? = Nothing) As Dbsalespipeline
        AssertIsNotNothingOrEmptyString(name)
        Dim join As New MelreDorQuery(Of Dbsalespipeline)(ddx)
        join.addWhereStringInsensitive("description", name)
        join.AddWhere("parentno", parentno)
        join.Run()
        If join.List.Count = 0 Then Return Nothing
        Return join.List(0)
    End Function

    ''' <summary>
    ''' When no stage matches, it creates and saves one at once, with the given description and
    ''' parent.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, ByVal name As String, Optional ByVal parentno As Integer? = Nothing) As Dbsalespipeline
        AssertIsNotNothingOrEmptyString(name)
        forName = Dbsalespipeline.findByName(ddx, name, parentno)
        If forName Is Nothing Then
            forName = New Dbsalespipeline
            forName.description = name
            forName.parentno = parentno
            ddx.BeginSave()
            ddx.Save(forName)
            ddx.EndSave()
        End If
    End Function
    ''' <summary>
    ''' Builds a compound ID of the description plus the parent's transport ID, repeating up the
    ''' tree. A root pairs its description with Nothing. GetLocalIDByTransportID resolves it through
    ''' description and parentno.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        If Not parentno Is Nothing Then
            loadParent()
            Return TransportableHelper.CompoundIDBuild({description, Parent.TransportID()})
        Else
            Return TransportableHelper.CompoundIDBuild({description, Nothing})
        End If
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDByParentChild(Of Dbsalespipeline)(ddx, id, "description", "parentno")
    End Function

End Class

End Namespace
