Imports Newtonsoft.Json

''' <summary>
''' Transport ids (keys that mean the same record in every database) and list files (.sie) of
''' transportable records.
''' </summary>
Public Module TransportableHelper

    ''' <summary>
    ''' One id from several parts; a part may be Nothing or another compound id.
    ''' </summary>
    Public Function CompoundIDBuild(ParamArray parts() As Object) As String
        Return JsonConvert.SerializeObject(parts)
    End Function

    Public Function CompoundIDParse(id As String) As List(Of String)
        Return JsonConvert.DeserializeObject(Of List(Of String))(id)
    End Function

    ''' <summary>
    ''' Key of the first T whose column equals the id; Nothing when none does.
    ''' </summary>
    Public Function GetLocalIDByTransportIDBySingleColumn(Of T As {DDbase, New})(ddx As MelreDorContext, id As String, colname As String) As Object
        Dim q As New MelreDorQuery(Of T)(ddx)
        q.AddWhere(colname, id)
        q.Run()
        If q.List.Count = 0 Then Return Nothing
        Return q.List(0).__primarykey
    End Function

    ''' <summary>
    ''' For records in a tree: the id is (column value, parent's transport id); the parent is
    ''' resolved first, a root has Nothing as its parent part.
    ''' </summary>
    Public Function GetLocalIDByTransportIDByParentChild(Of T As {DDbase, ITransportable, New})(ddx As MelreDorContext, id As String, colname As String, parentcolname As String) As Object
        Dim parts As List(Of String) = CompoundIDParse(id)
        Dim parentid As Object = Nothing
        If parts(1) IsNot Nothing Then
            parentid = New T().GetLocalIDByTransportID(ddx, parts(1))
            If parentid Is Nothing Then Return Nothing
        End If
        Dim q As New MelreDorQuery(Of T)(ddx)
        q.AddWhere(colname, parts(0))
        q.AddWhere(parentcolname, parentid)
        q.Run()
        If q.List.Count = 0 Then Return Nothing
        Return q.List(0).__primarykey
    End Function

    ''' <summary>
    ''' Writes the records' transport dictionaries to fn as a JSON list.
    ''' </summary>
    Public Sub SaveListSIE(Of T As {DDbase, ITransportableDictionary})(list As IEnumerable(Of T), fn As String)
        Dim rows As New List(Of Dictionary(Of String, Object))
        For Each ob In list
            rows.Add(ob.GetTransportableDictionary)
        Next
        IO.File.WriteAllText(fn, JsonConvert.SerializeObject(rows, Formatting.Indented))
    End Sub

    ''' <summary>
    ''' Reads a file of SaveListSIE into records bound to ddx, not saved. With matchExisting, a row
    ''' whose transport id (under tidkey) names a record of this database loads onto that record.
    ''' </summary>
    Public Function LoadListSIE(Of T As {DDbase, ITransportable, ITransportableDictionary, New})(ddx As MelreDorContext, fn As String, matchExisting As Boolean, tidkey As String) As List(Of T)
        Dim rows = JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(IO.File.ReadAllText(fn))
        Dim result As New List(Of T)
        For Each d In rows
            Dim ob As T = Nothing
            If matchExisting AndAlso d.ContainsKey(tidkey) AndAlso d(tidkey) IsNot Nothing Then
                Dim localid As Object = New T().GetLocalIDByTransportID(ddx, CStr(d(tidkey)))
                If localid IsNot Nothing Then ob = ddx.Load(Of T)(localid)
            End If
            If ob Is Nothing Then
                ob = New T
                ob._ddx = ddx
            End If
            ob.LoadFromTransportableDictionary(d)
            result.Add(ob)
        Next
        Return result
    End Function

End Module
