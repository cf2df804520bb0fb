' Assertion helpers throw InvalidBizException with both values and a reference in the message when
' the compared values disagree, plus a reflection helper that keeps an exception's original stack
' trace for rethrowing.
Imports melredor

Module ArchiverUtils
    Public Sub AssertAreEqual(ByVal ref As Integer?, ByVal a As Object, ByVal b As Object)
        If Not a = b Then Throw New InvalidBizException(String.Format("{0}<>{1} [{2}]", a, b, ref))
    End Sub
    Public Sub AssertAreEqual(ByVal ref As Integer?, ByVal a As Decimal, ByVal b As Decimal)
        If Not a = b Then Throw New InvalidBizException(String.Format("{0}<>{1}  [{2}]", a, b, ref))
    End Sub
    Public Sub AssertDifferenceLessThan(ByVal ref As Integer?, ByVal a As Decimal, ByVal b As Decimal, ByVal theAbsoluteDiff As Decimal)
        If Math.Abs(a - b) > theAbsoluteDiff Then Throw New InvalidBizException(String.Format("{0} vs {1} more than {3} different [{2}]", a, b, ref, theAbsoluteDiff))
    End Sub
    Public Sub AssertAreWithin(ByVal ref As String, ByVal a As Decimal, ByVal b As Decimal, ByVal margin_perc As Decimal)
        Dim diff_perc As Decimal
        ' Divides by whichever value is nonzero: a=95, b=100 gives 5%; a=10, b=0 gives 100%; both
        ' zero gives 0.
        If b = 0 Then
            If a = 0 Then
                diff_perc = 0
            Else
                diff_perc = (Math.Abs(1.0 - (b / a))) * 100
            End If
        Else
            diff_perc = (Math.Abs(1.0 - (a / b))) * 100
        End If
        ' A difference exactly equal to margin_perc passes, since only a greater one fails.
        If diff_perc > margin_perc Then Throw New InvalidBizException(String.Format("{0} diff {4:n2}% more than {3}% ({1} vs {2})", ref, a, b, margin_perc, diff_perc))
    End Sub

    ''' <summary>
    ''' Preseve the Original Stacktrace when re-throwing Exceptions
    ''' </summary>
    Public Sub PreserveStackTrace(ByVal exception As Exception)
        ' Invokes the non-public Exception method by reflection; call it on the caught exception
        ' before rethrowing it.
        Dim preserveStackTrace = GetType(Exception).GetMethod("InternalPreserveStackTrace", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        preserveStackTrace.Invoke(exception, Nothing)
    End Sub

End Module
