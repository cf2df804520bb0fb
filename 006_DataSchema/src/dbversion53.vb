''' <summary>
''' UpBeforeSync renames duplicated dbmaster.dbcode values. It fetches every row whose dbcode occurs
''' more than once, ordered by dbcode, and appends a space and a counter that restarts at 0 for each
''' new code, so three rows coded ABC become ABC 0, ABC 1 and ABC 2. Rows that share a code come
''' back in no set order, so which one gets 0 is not fixed. Single quotes are doubled before the new
''' code goes into the UPDATE text.
''' </summary>
Public Class dbversion53
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)

    End Sub
    Public Overrides Sub UpBeforeSync()
        Dim dups As Integer
        Dim cus, olddbcode, sql As String
        Dim items As List(Of Dictionary(Of String, Object))

        Dim xml0 As XElement = <sql>
SELECT dbcode,custno,(select count(*) from DBMASTER as dbm where dbm.dbcode = dbmaster.dbcode ) as dupcount FROM dbmaster 
where (select count(*) from DBMASTER as dbm where dbm.dbcode = dbmaster.dbcode ) > 1
order by dbmaster.DBCODE                  
              </sql>
        sql = xml0.Value
        items = New List(Of Dictionary(Of String, Object))
        items = _sync.getSQLvalues(sql)

        olddbcode = ""
        For Each item In items

            If olddbcode <> CStr(item("dbcode")) Then
                dups = 0
            Else
                dups += 1
            End If

            cus = String.Format("{0} {1}", CStr(item("dbcode")), dups)

            sql = String.Format("UPDATE dbmaster SET dbcode = '{0}' WHERE custno = {1}", cus.Replace("'", "''"), item("custno"))
            _sync.ExecuteSQL(sql)
            olddbcode = item("dbcode")
        Next

    End Sub
End Class
