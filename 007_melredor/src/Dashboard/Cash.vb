' Bank-account figures for the dashboard, each built by one of CommonDashboard's monthly GL series
' helpers and exposed through a read-only property. Each property passes its builder to the
' inherited Cache under its own key. With a history of 6, the series run from six months back to
' the current month, seven points oldest first.
Namespace Dashboard
    Public Class Cash : Inherits CommonDashboard

        ''' <summary>
        ''' Net bank movement per month: debits minus credits on bank-type accounts.
        ''' </summary>
        Function _Cashflow_6months() As List(Of KeyValue)
            Return _SeriesGLmonths(GL.Glacctype.Bank, CommonDashboardDtCr.Debit_min_Credit, 6)
        End Function

        ''' <summary>
        ''' Debits alone on bank accounts, i.e. money coming in each month.
        ''' </summary>
        Function _Cashflow_6monthsIn() As List(Of KeyValue)
            Return _SeriesGLmonths(GL.Glacctype.Bank, CommonDashboardDtCr.Debit, 6)
        End Function
        ''' <summary>
        ''' Credits alone on bank accounts, i.e. money going out each month.
        ''' </summary>
        Function _Cashflow_6monthsOut() As List(Of KeyValue)
            Return _SeriesGLmonths(GL.Glacctype.Bank, CommonDashboardDtCr.Credit, 6)
        End Function

        ''' <summary>
        ''' Uses the balance-sheet series, so each point is the cumulative bank balance up to that
        ''' month's last day rather than that month's movement.
        ''' </summary>
        Function _CashPosition_6months() As List(Of KeyValue)
            Return _SeriesGLBalanceSheetmonths(GL.Glacctype.Bank, CommonDashboardDtCr.Debit_min_Credit, 6)
        End Function


        ''' <summary>
        ''' Average monthly net expense per operating-expense account over the three full months
        ''' before the current one, sorted ascending.
        ''' </summary>
        Function _TopExpenses() As List(Of KeyValue)
            Dim lst = _SeriesGLmonthsAveragePerAccount(GL.Glacctype.AllOperatingExpenses, CommonDashboardDtCr.Debit_min_Credit, 3)


            Return lst
        End Function


        ''' <summary>
        ''' Retrieved through Cache under the key "CashFlow", with the builder passed as a delegate.
        ''' </summary>
        Public ReadOnly Property CashFlow() As List(Of KeyValue)
            Get
                Return CType(Cache("CashFlow", AddressOf _Cashflow_6months), List(Of KeyValue))
            End Get
        End Property

        Public ReadOnly Property CashFlowIn() As List(Of KeyValue)
            Get
                Return CType(Cache("CashFlowIn", AddressOf _Cashflow_6monthsIn), List(Of KeyValue))
            End Get
        End Property
        Public ReadOnly Property CashFlowOut() As List(Of KeyValue)
            Get
                Return CType(Cache("CashFlowOut", AddressOf _Cashflow_6monthsOut), List(Of KeyValue))
            End Get
        End Property
        Public ReadOnly Property CashPosition() As List(Of KeyValue)
            Get
                Return CType(Cache("CashPosition", AddressOf _CashPosition_6months), List(Of KeyValue))
            End Get
        End Property


        Public Sub New(ddx As MelreDorContext, scd As IDictionary(Of String, Object), branchno As Integer?)
            MyBase.New(ddx, scd, branchno)

        End Sub


    End Class
End Namespace
