' Makes pay methods transportable by using the Paymethod value as the key. It maps an incoming key
' back to a local ID by looking it up in the paymethod column.
Namespace Employee
Public Class Emp_Paymethod
    Inherits [melredor].DD.Employee.Emp_Paymethod
    Implements ITransportable
    Function TransportID() As String Implements ITransportable.TransportID
        Return Me.Paymethod
    End Function

    Function GetLocalIDByTransportID(ByVal ddx As MelreDorContext, ByVal id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Emp_Paymethod)(ddx, id, "paymethod")
    End Function

End Class
End Namespace
