' Lets language records travel between databases: TransportID yields a portable key, and
' GetLocalIDByTransportID resolves that key to the local ID through the given context.
Namespace Common
Public Class C_Languages
    Inherits melredor.DD.Common.C_Languages
    Implements ITransportable

#Region "Transport Mixin"
    ''' <summary>
    ''' Languages are matched across databases by their culture code.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return Me.culturecode
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' Passing "culturecode" ties the lookup to the column TransportID returns, so renaming one
        ' without the other breaks matching.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of C_Languages)(ddx, id, "culturecode")
    End Function
#End Region
End Class
End Namespace
