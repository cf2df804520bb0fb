Imports FirebirdSql.Data.FirebirdClient

Public Class dbversion169
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        'Add new table

        'Insert Existing AuditNo's
        Dim cmd As FbCommand
        ' gen_id with step 0 reads C_AUDITNO's current value without advancing it.
        Dim maxNo As Long = _sync.getSQLvalue("select gen_id(C_AUDITNO,0) FROM RDB$DATABASE")


        Dim SQL As String = <sql>CREATE TABLE C_AUDIT_TRAIL 
(
  AUDITNO                  INTEGER         NOT NULL,
 PRIMARY KEY (AUDITNO)
)</sql>.Value
        ' Errors are ignored so a rerun where the table exists still inserts.
        Try
            _sync.ExecuteSQL(SQL)
        Catch ex As Exception

        End Try


        cmd = _sync.SQLcommand("INSERT INTO C_AUDIT_TRAIL (AUDITNO) VALUES (@auditno)")
        cmd.Prepare()

        For i As Long = 1 To maxNo
            _sync.SetProgress(1, String.Format("Transfering AuditNos - {0} of {1}", i, maxNo))


            Try
                cmd.Parameters.Clear()
                cmd.Parameters.Add("auditno", i)
                cmd.ExecuteNonQuery()
            Catch ex As FbException
                ' A database error skips this number; the transaction and its earlier inserts are kept so the loop continues.
            Catch ex As Exception

            End Try

        Next

        cmd.Dispose()

    End Sub

End Class
