' Makes pay frequencies transportable by using the Frequency value as the key. It maps an incoming
' key back to a local ID by looking it up in the frequency column.
Namespace Employee
Public Class Emp_Pay_Frequency
    Inherits [melredor].DD.Employee.Emp_Pay_Frequency
    Implements ITransportable

    Function TransportID() As String Implements ITransportable.TransportID
        Return Me.Frequency
    End Function

    Function GetLocalIDByTransportID(ByVal ddx As MelreDorContext, ByVal id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Emp_Pay_Frequency)(ddx, id, "frequency")

    End Function
End Class
End Namespace
