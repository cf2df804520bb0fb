' Keeps bin locations as a tree through parentno. forName finds a bin by name under a given parent
' or creates and saves it, and forNameDelim walks a delimited path through forName so that every
' missing level is created. DisplayText and Level climb the parent chain recursively, loading each
' parent. FillItemCounts sets ItemCount on a list of bins from one grouped query.
Imports AppCore


Namespace Stock
Public Class Stbinlocations
    Inherits DD.Stock.Stbinlocations
    Implements AppCore.IDisplayText
    Public Property ItemCount As Integer

    ''' <summary>
    ''' The LEFT JOIN gives bins without items a count of 0; bins in lst that are missing from the
    ''' result keep their current ItemCount.
    ''' </summary>
    Public Shared Sub FillItemCounts(ddx As MelreDorContext, lst As IList(Of Stbinlocations))
        Dim sql As String
        sql = <sql>SELECT
  STBINLOCATIONS.GROUPNO,
  Count(stmaster.stockno) AS itemcount
FROM
  STBINLOCATIONS
  LEFT JOIN STMASTER ON STMASTER.BIN = STBINLOCATIONS.GROUPNO
GROUP BY
  STBINLOCATIONS.GROUPNO</sql>.Value

        Dim dlst = ddx.getSQLvalues(sql)
        Dim itemcounts As New Dictionary(Of Integer, Integer)
        For Each d In dlst
            itemcounts(d("groupno")) = d("itemcount")
        Next
        For Each stbin In lst
            If itemcounts.ContainsKey(stbin.groupno) Then
                stbin.ItemCount = itemcounts(stbin.groupno)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Find tree given name and delimiter
    ''' eg. forNameDelim(ddx, "Warehouse>Section 1>Shelve A-25", ">")
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="name"></param>
    ''' <param name="delim"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function forNameDelim(ddx As MelreDorContext, name As String, delim As Char) As Stbinlocations
        ' For "Warehouse>Section 1>Shelve A-25" the first part is looked up at top level, each
        ' following part under the previous bin's groupno, and the last bin is returned.
        Dim lst() As String = name.Split(delim)
        Dim sbls As Stbinlocations = Nothing
        Dim parentno As Integer? = Nothing
        For Each s In lst
            ' trim the name to remove spaces in case a space is used on either side of the delimiter
            s = s.Trim()
            sbls = Stbinlocations.forName(ddx, s, parentno)
            parentno = sbls.groupno
        Next
        Return sbls
    End Function

    Public Shared Function forName(ddx As MelreDorContext, name As String, Optional parentno As Integer? = Nothing) As Stbinlocations
        Dim dq As New MelreDorQuery(Of Stbinlocations)(ddx)
        ' The name is cut to 99 characters and trimmed, then matched case-insensitively under
        ' exactly this parent, where a Nothing parent means top level.
        name = Left(name, 99)
        name = name.Trim()
        dq.addWhereStringInsensitive("description", name)
        dq.AddWhere("parentno", parentno)
        dq.Run()
        ' A missing bin is saved at once in its own save, so later path parts can use its groupno.
        If dq.List.Count = 0 Then
            Dim sbin As New Stbinlocations
            sbin.__LoadingMode = True
            sbin._ddx = ddx
            sbin.description = name
            sbin.parentno = parentno
            ddx.BeginSave(False, False, Nothing, Nothing)
            ddx.Save(sbin)
            ddx.EndSave(False)
            Return sbin
        End If
        Return dq.List(0)
    End Function

    ''' <summary>
    ''' Builds the path from the root down, for example "Warehouse&gt;Section 1&gt;Shelve A-25".
    ''' </summary>
    Private Function _display(l As Stbinlocations) As String
        If l.parentno Is Nothing Then
            Return l.description
        End If
        l.loadParent(False, False)
        Return (_display(l.Parent) & ">" & l.description)
    End Function

    Public Overridable ReadOnly Property DisplayText() As String Implements AppCore.IDisplayText.DisplayText
        Get
            Return _display(Me)
        End Get
    End Property

    ''' <summary>
    ''' Top-level bins are level 1, and each child is one more than its parent.
    ''' </summary>
    Private Function _level(l As Stbinlocations) As Integer
        If l.parentno Is Nothing Then
            Return 1
        End If
        l.loadParent(False, False)
        Return (_level(l.Parent) + 1)
    End Function

    Public Overridable Function Level() As Integer
        Return _level(Me)
    End Function

    Dim _selected As Boolean = False
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            If _selected <> value Then
                _selected = value
                PropertyHasChanged("Selected")
            End If
        End Set
    End Property
End Class
End Namespace
