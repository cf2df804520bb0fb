' Adds cross-database transport to the freight method entity: TransportID yields a portable key,
' and GetLocalIDByTransportID maps such a key back to a local ID through the given context.
Namespace Common
Public Class C_Freightmethods
    Inherits DD.Common.C_Freightmethods

    Implements ITransportable

#Region "Transport Mixin"
    ''' <summary>
    ''' Freight methods are matched across databases by their description text.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' The column name passed here must be the same field that TransportID returns, or keys
        ' will not match.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of C_Freightmethods)(ddx, id, "description")
    End Function
#End Region
End Class
End Namespace
