' Before sync, renames crmaster creditor codes that clash when compared without regard to case.
' One query returns each row whose lowercased crcode occurs more than once, sorted by the
' lowercased code. The loop numbers the rows within each group and writes back the lowered code
' with that number added, matching rows by creditorno.
Imports FirebirdSql.Data.FirebirdClient

Public Class dbversion306
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        'Duplicates existed in a customer database for crcodes
        Dim c As Integer
        Dim cmd As FbCommand
        Dim crcode As String, SQL As String
        Dim values As List(Of Dictionary(Of String, Object))
        Dim crcodeLast As String
        Dim row As Dictionary(Of String, Object)
        Dim xSQL As XElement
        xSQL = <sql>
SELECT crcode,creditorno,(select count(*) from crMASTER as crm where lower(crm.crcode) = lower(crmaster.crcode) ) as dupcount FROM crmaster 
where (select count(*) from crMASTER as crm where lower(crm.crcode) = lower(crmaster.crcode) ) > 1
order by lower(crmaster.crCODE)
              </sql>
        SQL = xSQL.Value
        values = New List(Of Dictionary(Of String, Object))
        values = _sync.getSQLvalues(SQL)
        crcodeLast = ""
        For Each row In values

            row("crcode") = row("crcode").ToString.ToLower

            ' Sorting keeps each group's rows together, so c restarts at 0 when the code changes.
            ' Example: "ABC" and "abc" become "abc 0" and "abc 1"; every row of a group is
            ' renamed, the first one included.
            If crcodeLast <> CStr(row("crcode")) Then
                c = 0
            Else
                c = c + 1
            End If

            ' Cuts the code to 18 characters before the space and counter are added.
            crcode = String.Format("{0} {1}", Left(CStr(row("crcode")), 18), c)

            cmd = _sync.SQLcommand("UPDATE crmaster SET crcode = @crcode WHERE creditorno = @creditorno")
            cmd.Parameters.Add("crcode", crcode)
            cmd.Parameters.Add("creditorno", row("creditorno"))
            _sync.__ExecuteSQLcommand(cmd)
            crcodeLast = row("crcode")

        Next
    End Sub

End Class
