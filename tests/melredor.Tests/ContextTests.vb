Imports melredor.Common
Imports Xunit

Public Class ContextTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    Private Function NewTitle(ddx As MelreDorContext, name As String) As C_Title
        Dim t As New C_Title With {.title = name}
        Assert.True(ddx.Save(t))
        Return t
    End Function

    <Fact>
    Public Sub Save_InsertsWithReturnedKey_ThenUpdatesOnlyWhenChanged()
        Dim ddx = _db.NewContext
        Dim t = NewTitle(ddx, "Dr")
        Assert.True(t.titleno > 0)

        Dim loaded = _db.NewContext.Load(Of C_Title)(t.titleno)
        Assert.Equal("Dr", loaded.title)
        Assert.False(ddx.HasChanged(loaded))
        ' Nothing changed: no UPDATE is sent and Save reports False.
        Assert.False(ddx.Save(loaded))

        loaded.title = "Prof"
        Assert.True(ddx.HasChanged(loaded))
        Assert.True(ddx.Save(loaded))
        Assert.Equal("Prof", _db.NewContext.Load(Of C_Title)(t.titleno).title)
    End Sub

    <Fact>
    Public Sub Delete_RemovesTheRow()
        Dim ddx = _db.NewContext
        Dim t = NewTitle(ddx, "Rev")
        Dim deleted As Boolean = False
        AddHandler t.AfterDelete, Sub() deleted = True
        ddx.Delete(t)
        Assert.True(deleted)
        Assert.False(ddx.Exists(Of C_Title)(t.titleno))
        Assert.Throws(Of DatabaseNotFoundException)(Function() ddx.Load(Of C_Title)(t.titleno))
    End Sub

    <Fact>
    Public Sub Rollback_ForgetsTheInsertedKey()
        Dim ddx = _db.NewContext
        ddx.BeginSave()
        Dim t = NewTitle(ddx, "Sir")
        Dim key = t.titleno
        ddx.RollbackTransaction()
        Assert.Equal(0, t.titleno)
        Assert.False(ddx.Exists(Of C_Title)(key))
    End Sub

    <Fact>
    Public Sub Query_FiltersOrdersPagesAndCounts()
        Dim ddx = _db.NewContext
        For Each n In {"qa", "qc", "qb", "qd"}
            NewTitle(ddx, n)
        Next
        Dim q As New MelreDorQuery(Of C_Title)(ddx)
        q.AddWhere("title", "like", "q%")
        q.AddOrderBy("title desc")
        Assert.Equal(4L, q.Count)
        q.Run(2, 2)
        Assert.Equal({"qc", "qb"}, q.List.Select(Function(x) x.title).ToArray)
    End Sub

    <Fact>
    Public Sub DuplicateKey_BecomesConstraintException()
        Dim ddx = _db.NewContext
        Dim t = NewTitle(ddx, "Ms")
        Dim dup As New C_Title With {.title = "Ms2", .titleno = t.titleno, .__forceInsert = True}
        Assert.Throws(Of DatabaseConstraintException)(Function() ddx.Save(dup))
    End Sub

    <Fact>
    Public Sub TransportId_FindsTheRecordOfThisDatabase()
        Dim ddx = _db.NewContext
        Dim t = NewTitle(ddx, "Capt")
        Assert.Equal(t.titleno, CInt(New C_Title().GetLocalIDByTransportID(ddx, t.TransportID)))
        Assert.Null(New C_Title().GetLocalIDByTransportID(ddx, "no such title"))
    End Sub

    <Fact>
    Public Sub Exists_OnFailingSql_LeavesNoTransactionOpen()
        Dim ddx = _db.NewContext
        Assert.ThrowsAny(Of Exception)(Function() ddx.Exists("NO_SUCH_TABLE", "x", 1))
        Assert.False(ddx.IsTransactionActive)
    End Sub

    <Fact>
    Public Sub GetWhere_InlinesOrValuesOfTheFirstClause()
        Dim q As New MelreDorQuery(Of C_Title)(_db.NewContext)
        q.AddWhere("title", "a").OrValue("b")
        Assert.Contains("title = 'b'", q.GetWhere())
    End Sub

    <Fact>
    Public Sub PagingContext_ReportsTheProgressOfItsOwnQueryOnly()
        Dim ddx = _db.NewContext
        NewTitle(ddx, "pg")
        Dim pc As New MelreDorPagingContext(Of C_Title)("title", 10, ddx)
        Dim progress = 0
        AddHandler pc.ListRetrieve, Sub(idx) progress += 1
        ddx.NewQuery(Of C_Title)().Run()
        Assert.Equal(0, progress)
        pc.MoveFirst()
        Assert.True(progress > 0)
    End Sub

    ''' <summary>
    ''' A caller's context that runs what is sent to it when the caller's thread takes it.
    ''' </summary>
    Private Class PumpedContext
        Inherits Threading.SynchronizationContext
        Public ReadOnly Queue As New Concurrent.BlockingCollection(Of Action)
        Public Overrides Sub Send(d As Threading.SendOrPostCallback, state As Object)
            Using done As New Threading.ManualResetEventSlim
                Queue.Add(Sub()
                              d(state)
                              done.Set()
                          End Sub)
                done.Wait()
            End Using
        End Sub
    End Class

    <Fact>
    Public Sub RunAsync_RefillsTheListOnTheCallersContext()
        Dim ddx = _db.NewContext
        NewTitle(ddx, "async")
        Dim q As New MelreDorQuery(Of C_Title)(ddx)
        q.AddWhere("title", "async")
        Dim caller As New PumpedContext
        Dim previous = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(caller)
        Try
            q.RunAsync(Nothing, Nothing)
        Finally
            Threading.SynchronizationContext.SetSynchronizationContext(previous)
        End Try
        Dim refill As Action = Nothing
        Assert.True(caller.Queue.TryTake(refill, 30000))
        refill()
        Assert.Equal("async", q.List.Single.title)
    End Sub

    Private Class FailingTitleTask
        Inherits DataTask(Of C_Title)
        Protected Overrides Sub Process(ob As C_Title, ddx As MelreDorContext)
            ddx.Save(New C_Title With {.title = "half"})
            Throw New InvalidOperationException("fails")
        End Sub
    End Class

    <Fact>
    Public Sub DataTaskProcessOne_OnFailure_RollsBackAndClosesTheTransaction()
        Dim ddx = _db.NewContext
        Dim task As New FailingTitleTask
        Assert.Throws(Of InvalidOperationException)(Sub() task.ProcessOne(ddx, New C_Title With {.title = "whole"}))
        Assert.False(ddx.IsTransactionActive)
        Assert.Null(_db.NewContext.getSQLvalue("select titleno from C_TITLE where title = 'half'"))
    End Sub
End Class
