' Builds general-ledger accounts from rows whose account-name cell is a ">"-separated path. Each
' segment is resolved with Glaccount.forName under the previous segment's account number, using
' the account type named in the row. The additional code is written only to the last account in
' the path.
Imports melredor


Public Class GLAccountFileImport
    Inherits FileImportBase

    Sub New()
        MyBase.New()


        Dim acctype As ColumnImportMapping = MyBase.addMap("Account Name", "account-name")
        acctype.Required = True


        Dim acname As ColumnImportMapping = MyBase.addMap("Account Type", "account-type")
        acname.Required = True


        Dim acctadditional As ColumnImportMapping = MyBase.addMap("Additional Code", "additional-code")

    End Sub

    ''' <summary>
    ''' For "Assets&gt;Current&gt;Bank", Assets is resolved with no parent, Current under Assets'
    ''' accountno, and Bank under Current's accountno. Only Bank receives the additional code.
    ''' </summary>
    Private Sub GLAccountFileImport_OnRow(ddx As MelreDorContext, row As Dictionary(Of Integer, String)) Handles MyBase.OnRow
        Dim accountname As String
        Dim accounttype As String
        Dim vals As Dictionary(Of String, Object) = MyBase.getValues(row)
        accountname = vals("account-name")
        accounttype = vals("account-type")

        Dim sacname As String() = Split(accountname, ">")
        Dim plevel As Integer? = Nothing

        Dim i As Integer = 0


        For Each sa As String In sacname

            ' When the type name is unknown, a notice is added and the rest of the path is
            ' skipped; segments already resolved stay as they are.
            Dim ga As GL.Glacctype = GL.Glacctype.findByName(ddx, accounttype)
            If ga Is Nothing Then

                Notices.Add(String.Format("Account Type {1} does not exist ({0})", accountname, accounttype))
                Exit Sub

            End If

            Dim m As GL.Glaccount = GL.Glaccount.forName(ddx, sa, plevel, ga.acctype)


            '2) If the last then only do we get the aditional code
            Dim islast As Boolean = (i = (sacname.Length - 1))


            'update additional code
            If islast AndAlso Not String.IsNullOrEmpty(vals("additional-code")) Then
                m.accountcode = vals("additional-code")
                ddx.Save(m)
            End If


            ' The parent for the next segment is this account's number.
            plevel = m.accountno
            i = i + 1
        Next
    End Sub

End Class
