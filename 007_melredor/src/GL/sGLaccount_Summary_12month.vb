' Builds a twelve-month view per GL account by running a one-month account summary for each of the
' twelve months ending at the given month. Each month's flattened accounts are slotted into that
' month's column of a shared row keyed by account number. A small value-and-date pair for chart
' points follows.
Namespace GL
Public Class sGLaccount_Summary_12month

    Public Function Generate(end_year As Integer, end_month As Integer) As List(Of sGLaccountMonth)
        Dim dict As New Dictionary(Of Integer, sGLaccountMonth)

        For i = 0 To 11

            ' A new summary object is created each pass, so nothing from one month's run is reused
            ' in the next.
            Dim ss As New sGLaccount_Summary
            ' DateSerial rolls a month below 1 back into earlier years: end_month 3 with i = 5
            ' gives month -2, which becomes October of the previous year.
            Dim date_from = DateSerial(end_year, end_month - i, 1)
            ss.Run(date_from, AppCore.Utils.DateLastDayOfMonth(date_from), 1000, Nothing, Nothing)
            Dim accounts = sGLaccount_Summary.Flatten(ss.Accounts, Nothing)


            For Each acc In accounts

                ' An account found in any of the twelve months gets one row. If an account number
                ' repeats within one month, the later entry overwrites the earlier one.
                If Not dict.ContainsKey(acc.AccountNo) Then
                    dict(acc.AccountNo) = New sGLaccountMonth
                End If

                ' Month1 is the end month itself and Month12 is eleven months before it. A month
                ' where an account does not appear leaves that slot unset.
                Select Case i + 1

                    Case 1
                        dict(acc.AccountNo).Month1 = acc
                    Case 2
                        dict(acc.AccountNo).Month2 = acc
                    Case 3
                        dict(acc.AccountNo).Month3 = acc
                    Case 4
                        dict(acc.AccountNo).Month4 = acc
                    Case 5
                        dict(acc.AccountNo).Month5 = acc
                    Case 6
                        dict(acc.AccountNo).Month6 = acc
                    Case 7
                        dict(acc.AccountNo).Month7 = acc
                    Case 8
                        dict(acc.AccountNo).Month8 = acc
                    Case 9
                        dict(acc.AccountNo).Month9 = acc
                    Case 10
                        dict(acc.AccountNo).Month10 = acc
                    Case 11
                        dict(acc.AccountNo).Month11 = acc
                    Case 12
                        dict(acc.AccountNo).Month12 = acc

                End Select

            Next
        Next
        Return dict.Values.ToList
    End Function


End Class

Public Class StatementChartDatapoint

    Public Sub New(_value As Decimal, _datum As Date)
        Me.Value = _value
        Me.Datum = _datum
    End Sub
    Public Property Value As Decimal
    Public Property Datum As Date

End Class

End Namespace
