Namespace Customer
''' <summary>
''' Customer area looked up by description, and transported by description text.
''' </summary>
Public Class Dbarea
        Inherits DD.Customer.Dbarea
        Implements ITransportable

    ''' <summary>
    ''' Returns area db instance for given name. Creates if required. Name will be transformed to matching
    ''' case if already exists
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function forName(ddx As MelreDorContext, name As String) As Dbarea
            Dim qry As New MelreDorQuery(Of Dbarea)(ddx)
            Dim newcol As Dbarea
        ' Case-insensitive match on description; the first matching row is returned when several
        ' differ only in case.
        qry.addWhereStringInsensitive("description", name)
        qry.Run()
        ' No check is made on name here, so whatever is given becomes the new description and is
        ' saved at once.
        If qry.List.Count = 0 Then
                newcol = New Dbarea
                newcol.description = name
            ddx.BeginSave()
                ddx.Save(newcol)
            ddx.EndSave()
            Else
                newcol = qry.List.First
            End If

            Return newcol
        End Function

#Region "==================================================================== ITransportable"

        ''' <summary>
        ''' Transport key is the description, resolved on import by the same single column.
        ''' </summary>
        Public Function TransportID() As String Implements ITransportable.TransportID
            Return description
        End Function

        Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
            Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Dbarea)(ddx, id, "description")
        End Function
#End Region
    End Class
End Namespace
