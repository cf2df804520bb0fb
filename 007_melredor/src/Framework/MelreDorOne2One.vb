''' <summary>
''' One-to-one sibling of MelreDorDetailBindingList: the single Tother row whose fkcolname holds
''' the master's key. Other is Nothing until Load finds a row or SetOther attaches one.
''' </summary>
Public Class MelreDorOne2One(Of Tone As DDbase, Tother As {DDbase, IDetailObject(Of Tone), New})

    Private _fkcolname As String
    Private _masterref As WeakReference
    Private _other As Tother
    Private _loaded As Boolean = False

    Public Sub New(fkcolname As String, masterob As Tone)
        _fkcolname = fkcolname
        _masterref = New WeakReference(masterob)
    End Sub

    ''' <summary>
    ''' The master; weak, so the link does not keep it alive.
    ''' </summary>
    Public ReadOnly Property _one As Tone
        Get
            If _masterref.IsAlive Then Return CType(_masterref.Target, Tone)
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Other As Tother
        Get
            Return _other
        End Get
    End Property

    Public Sub SetOther(o As Tother)
        _other = o
        _loaded = True
    End Sub

    ''' <summary>
    ''' Loads once unless reload is set; with no row Other stays Nothing.
    ''' </summary>
    Public Sub Load(Optional ddx As MelreDorContext = Nothing, Optional reload As Boolean = False)
        If _loaded AndAlso Not reload Then Exit Sub
        If ddx Is Nothing Then ddx = _one._ddx
        _other = Nothing
        If _one.__primarykey IsNot Nothing Then
            Dim q As New MelreDorQuery(Of Tother)(ddx)
            q.AddWhere(_fkcolname, _one.__primarykey)
            q.Run()
            If q.List.Count > 0 Then
                _other = q.List(0)
                _other.__LoadingMode = True
                _other.setParent(_one)
                _other.__LoadingMode = False
            End If
        End If
        _loaded = True
    End Sub

    ''' <summary>
    ''' Saves Other, if any, under the master's key.
    ''' </summary>
    Public Sub Save(ddx As MelreDorContext)
        If _other Is Nothing Then Exit Sub
        _other._ddx = ddx
        _other.setParent(_one)
        ddx.Save(_other)
    End Sub

End Class
