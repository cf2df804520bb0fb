Namespace Customer
    Public Class Dbcontactjobdesc
        Inherits DD.Customer.Dbcontactjobdesc

        ''' <summary>
        ''' Return a new or existing contact job description object for the given text
        ''' </summary>
        ''' <param name="ddx"></param>
        ''' <param name="jobdescr">Can not be null or empty</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function JobFromName(ddx As MelreDorContext, jobdescr As String) As Dbcontactjobdesc
            AssertIsNotNothingOrEmptyString(jobdescr)
            Dim cj As Dbcontactjobdesc

            Dim qry As New MelreDorQuery(Of Dbcontactjobdesc)(ddx)
            ' Case-insensitive match, so text differing only in case reuses the existing row and
            ' its stored spelling.
            qry.addWhereStringInsensitive("description", jobdescr)
            qry.Run()
            ' A missing description is saved at once in its own save block, so the returned object
            ' already exists in the database.
            If qry.List.Count = 0 Then
                cj = New Dbcontactjobdesc
                cj.description = jobdescr
                ddx.BeginSave()
                ddx.Save(cj)
                ddx.EndSave()
            Else
                cj = qry.List.First
            End If
            Return cj
        End Function

    End Class
End Namespace
