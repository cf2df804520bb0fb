''' <summary>
''' Base classes for tasks that apply one Process step to every record of type T. Run gathers
''' primary keys from the query that CreateMelreDorQuery builds and queues them for the base class
''' to consume; each key is then loaded, processed and saved through ProcessItem. DataTaskController
''' only hands tasks on to its base.
''' </summary>
Public MustInherit Class DataTaskBase
    Inherits MaintenanceBase

    Public MustOverride Sub Setup(dtc As DataTaskController)

End Class

Public MustInherit Class DataTask(Of T As {DDbase, New})
    Inherits MultiConsumerTaskWithDB(Of Integer)

    Protected MustOverride Sub Process(ByVal ob As T, ByVal ddx As MelreDorContext)

    Public Overridable Sub Setup(dtc As DataTaskController)

        ''do nothing unless overriden
    End Sub


    ''' <summary>
    ''' Runs Process and saves in one session; on any exception the transaction is rolled back and
    ''' the error rethrown, so EndSave is not reached.
    ''' </summary>
    Public Sub ProcessOne(ddx As MelreDorContext, ob As T)
        ddx.BeginSave()
        Try
            Process(ob, ddx)
            ddx.Save(ob)
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try
        ddx.EndSave()
    End Sub

    Protected Overridable Function CreateMelreDorQuery(ddx As MelreDorContext) As MelreDorQuery(Of T)
        Dim qry As New MelreDorQuery(Of T)(ddx)
        Return qry
    End Function

    Public Overrides Sub ProcessItem(ddx As MelreDorContext, pk As Integer)
        Dim ob As T = ddx.Load(Of T)(pk)
        Process(ob, ddx)
        ddx.Save(ob)
    End Sub

    Public Overrides Sub Run(ddx As MelreDorContext)
        ''Creat eht melredor query
        Dim qry As MelreDorQuery(Of T) = CreateMelreDorQuery(ddx)

        Me.ReportProgress(0, "Counting...")
        ' Only keys are read up front, so overriding CreateMelreDorQuery narrows which records get
        ' processed.
        Dim keys As List(Of Integer) = ddx.getSQLScalarValues(Of Integer)(qry.asPKSubSelect)
        Me.AddRange(keys)

        MyBase.Run(ddx)
    End Sub

End Class

Public Class DataTaskController
    Inherits DTaskMaster

    Public Overrides Sub addTask(task As DTask)
        MyBase.addTask(task)
    End Sub
End Class
