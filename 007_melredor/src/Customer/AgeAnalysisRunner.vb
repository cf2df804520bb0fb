' Computes customer age analyses as of a given date by calling DbMasterExtended.AgeAnalysis once
' per customer number inside a multi-consumer database task. GetResult then wraps the collected
' ResultValues in a binding list. AgeAnalysisRunner receives its customer numbers in the
' constructor. AgeAnalysisAllRunner instead fills them in its PreRun handler from the database, so
' its list is only known once the run starts. Both runners set IsReadOnly before any work is
' queued.
Namespace Customer
Public Class AgeAnalysisRunner
    Inherits MultiConsumerTaskWithDBAndResult(Of Integer, Queries.customer_age_analysis)

    ''' <summary>
    ''' Cutoff date passed unchanged to every AgeAnalysis call; it stays fixed for the runner's
    ''' lifetime.
    ''' </summary>
    Dim asOfDate As Date
    Public Sub New(asof As Date, custnolist As List(Of Integer))
        Me.asOfDate = asof
        Me.IsReadOnly = True
        AddRange(custnolist, True)
    End Sub

    ''' <summary>
    ''' Maps one customer number to one age-analysis row; the Nothing and True arguments are the
    ''' same for every customer.
    ''' </summary>
    Public Overrides Function ProduceItem(ddx As MelreDorContext, custno As Integer) As Queries.customer_age_analysis
        Return DbMasterExtended.AgeAnalysis(ddx, custno, asOfDate, Nothing, True)
    End Function

    Public Function GetResult() As MelreDorBindingList(Of Queries.customer_age_analysis)
        Return New MelreDorBindingList(Of Queries.customer_age_analysis)(ResultValues.ToArray)
    End Function

End Class

''' <summary>
''' Convenience Task For Getting All Customers Age Analysis as of a specific Date. Call Go(), start the returned task, and Await on results
''' </summary>
Public Class AgeAnalysisAllRunner
    Inherits MultiConsumerTaskWithDBAndResult(Of Integer, Queries.customer_age_analysis)

    ''' <summary>
    ''' Defaults to True, and Go never changes it, so Go only covers customers that have dbdetail
    ''' rows.
    ''' </summary>
    Public Property CustomersWithTransactionsOnly As Boolean = True

    Dim asOfDate As Date
    Public Sub New(asof As Date)
        Me.asOfDate = asof
        Me.IsReadOnly = True
    End Sub

    Public Overrides Function ProduceItem(ddx As MelreDorContext, custno As Integer) As Queries.customer_age_analysis
        Return DbMasterExtended.AgeAnalysis(ddx, custno, asOfDate, Nothing, True)
    End Function

    ''' <summary>
    ''' Queues customer numbers when the run starts: distinct custno values from dbdetail when
    ''' restricted, otherwise every custno in dbmaster.
    ''' </summary>
    Private Sub AgeAnalysisAllRunner_PreRun(ddx As MelreDorContext) Handles Me.PreRun
        If CustomersWithTransactionsOnly = True Then
            AddRange(ddx.getSQLScalarValuesInteger("select distinct custno from dbdetail", Nothing), True)
        Else
            AddRange(ddx.getSQLScalarValuesInteger("select custno from dbmaster", Nothing), True)
        End If

    End Sub

    Public Function GetResult() As MelreDorBindingList(Of Queries.customer_age_analysis)
        Return New MelreDorBindingList(Of Queries.customer_age_analysis)(ResultValues.ToArray)
    End Function

    ''' <summary>
    ''' The Task is built with its constructor and so is not started; the caller must Start it
    ''' before awaiting. Inside it the runner runs synchronously on the passed context.
    ''' </summary>
    Shared Function Go(ddx As MelreDorContext, asof As Date) As Task(Of MelreDorBindingList(Of Queries.customer_age_analysis))
        Return New Task(Of MelreDorBindingList(Of Queries.customer_age_analysis))(Function()
                                                                                        Dim runner As New AgeAnalysisAllRunner(asof)
                                                                                        runner.RunSync(ddx)
                                                                                        Return runner.GetResult
                                                                                    End Function)
    End Function

End Class


End Namespace
