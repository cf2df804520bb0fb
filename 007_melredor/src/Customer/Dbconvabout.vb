' Provides conversation topic lookup rows that are found or created by description. The
' description also serves as the transport ID used to match rows across databases.
Namespace Customer
Public Class Dbconvabout
    Inherits DD.Customer.Dbconvabout
    Implements ITransportable

    ''' <summary>
    ''' get or create new given name.
    ''' </summary>
    ''' <param name="descr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function fromName(descr As String) As Dbconvabout
        ' Returns Nothing for a Nothing description. Opens its own new context instead of taking
        ' one, returns the first case-insensitive match, and otherwise creates and saves a new row
        ' inside a BeginSave/EndSave pair.
        If descr Is Nothing Then Return Nothing

        Dim ddx = newMelreDorContext()
        Dim ca As Dbconvabout
        Dim qry As New MelreDorQuery(Of Dbconvabout)(ddx)
        qry.addWhereStringInsensitive("description", descr)
        qry.Run()
        If qry.List.Count = 0 Then
            ca = New Dbconvabout
            ca.description = descr
            ddx.BeginSave()
            ddx.Save(ca)
            ddx.EndSave()
        Else
            ca = qry.List.First
        End If
        Return ca
    End Function

#Region "==================================================================== ITransportable"


    ''' <summary>
    ''' The description is the transport key, and GetLocalIDByTransportID resolves it back by the
    ''' same column.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Dbconvabout)(ddx, id, "description")
    End Function
#End Region
End Class
End Namespace
