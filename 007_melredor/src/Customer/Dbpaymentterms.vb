' Adds find-or-create and null-cleanup helpers to the payment-terms entity, and transports it by
' its name.
Imports DDbase
Imports DataSchema

Namespace Customer
Public Class Dbpaymentterms
    Inherits melredor.DD.Customer.Dbpaymentterms
    Implements ITransportable

    ''' <summary>
    ''' Returns the first row whose PAIDWITHINDAYS equals days. If none exists, it saves a new one;
    ''' for days=30 the name is "30 day", the description is "Pay within 30 days", and terms is also
    ''' 30.
    ''' </summary>
    Public Shared Function forDays(ByVal ddx As MelreDorContext, ByVal days As Integer) As Dbpaymentterms
        Dim Q As New MelreDorQuery(Of Dbpaymentterms)(ddx)
        Q.AddWhere("PAIDWITHINDAYS", days)
        Q.Run()
        If Q.List.Count = 0 Then
            forDays = New Dbpaymentterms
            forDays.paidwithindays = days
            forDays.terms = days
            forDays.description = String.Format("Pay within {0} days", days)
            forDays.name = String.Format("{0} day", days)
            ddx.BeginSave()
            ddx.Save(forDays)
            ddx.EndSave()
        Else
            forDays = Q.List(0)
        End If
    End Function

    Public Shared Sub Maintenance(ByVal ddx As MelreDorContext)
        ' Order matters here. This statement also zeroes PAIDWITHINDAYS on rows lacking TERMS, and
        ' the next one catches any remaining null PAIDWITHINDAYS.
        ddx.runSQL("update Dbpaymentterms SET TERMS=0,PAIDWITHINDAYS=0 WHERE TERMS is null")
        ddx.runSQL("update Dbpaymentterms SET PAIDWITHINDAYS=0 WHERE PAIDWITHINDAYS is null")
        ddx.runSQL("update Dbpaymentterms SET EARLYPAYMENT_DISCOUNT_PERC=0 WHERE EARLYPAYMENT_DISCOUNT_PERC is null")
    End Sub


    ''' <summary>
    ''' The name is the transport key, and GetLocalIDByTransportID resolves it back through the name
    ''' column.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return name
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Dbpaymentterms)(ddx, id, "name")
    End Function
End Class
End Namespace
