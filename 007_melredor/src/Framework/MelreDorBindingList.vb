Imports System.ComponentModel

''' <summary>
''' List of records as MelreDorContext.List and MelreDorQuery fill it; saves and deletes through a
''' context.
''' </summary>
<Serializable()>
Public Class MelreDorBindingList(Of T As {DDbase, New})
    Inherits BindingList(Of T)
    Implements IMelreDorBindingList

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Copies the items into a list of its own, so adding here does not touch the source.
    ''' </summary>
    Public Sub New(items As IList(Of T))
        MyBase.New(New List(Of T)(items))
    End Sub

    ''' <summary>
    ''' Saves every item through ddx in list order.
    ''' </summary>
    Public Sub Save(ddx As MelreDorContext) Implements IMelreDorBindingList.Save
        For Each ob As T In Me.ToList
            ddx.Save(ob)
        Next
    End Sub

    ''' <summary>
    ''' Deletes the record from the database, then removes it from the list.
    ''' </summary>
    Public Sub Delete(ddx As MelreDorContext, ob As Object) Implements IMelreDorBindingList.Delete
        ddx.Delete(CType(ob, DDbase))
        Me.Remove(CType(ob, T))
    End Sub

    Public Function asList() As List(Of T)
        Return Me.ToList
    End Function

    Public Sub AddRange(items As IEnumerable(Of T))
        For Each ob In items
            Me.Add(ob)
        Next
    End Sub

    ''' <summary>
    ''' Replaces the contents with the given items.
    ''' </summary>
    Public Sub ReplaceList(items As IEnumerable(Of T))
        Dim copy As List(Of T) = items.ToList
        Me.Clear()
        AddRange(copy)
    End Sub

End Class
