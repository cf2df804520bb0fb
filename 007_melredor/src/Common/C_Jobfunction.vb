' Gives the job function entity a transport key so records can be paired across databases;
' GetLocalIDByTransportID resolves the key from TransportID back to a local ID.
Namespace Common
Public Class C_Jobfunction
    Inherits DD.Common.C_Jobfunction

    Implements ITransportable

#Region "Transport Mixin"
    ''' <summary>
    ''' Job functions are matched across databases by their jobfunction text.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return jobfunction
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' The string "jobfunction" names the same column TransportID reads, which keeps export and
        ' lookup in step.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of C_Jobfunction)(ddx, id, "jobfunction")
    End Function
#End Region
End Class
End Namespace
