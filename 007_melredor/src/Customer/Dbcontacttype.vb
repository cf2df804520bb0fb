Namespace Customer
    Public Class Dbcontacttype
        Inherits DD.Customer.Dbcontacttype

        ''' <summary>
        ''' Return a new or existing contact type object for the given name
        ''' </summary>
        ''' <param name="ddx"></param>
        ''' <param name="name"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function forName(ddx As MelreDorContext, name As String) As Dbcontacttype
            Dim ct As Dbcontacttype

            Dim qry As New MelreDorQuery(Of Dbcontacttype)(ddx)
            ' Case-insensitive lookup; an existing type comes back with its stored spelling, not
            ' the spelling of the given name.
            qry.addWhereStringInsensitive("description", name)
            qry.Run()
            ' No match creates the type and saves it immediately through the caller's context.
            If qry.List.Count = 0 Then
                ct = New Dbcontacttype
                ct.description = name
                ddx.BeginSave()
                ddx.Save(ct)
                ddx.EndSave()
            Else
                ct = qry.List.First
            End If
            Return ct
        End Function
    End Class
End Namespace
