' Finds bank branches by branch code, optionally narrowed to one bank, and forNameBankno creates
' and saves a branch when none matches. The transport ID joins the branch code with the bank's own
' transport ID through TransportableHelper. GetLocalIDByTransportID splits that ID, resolves the
' bank through C_Banks first, and then finds the branch within that bank.
Namespace Common
Public Class C_Bankbranches
    Inherits melredor.DD.Common.C_Bankbranches
    Implements ITransportable

    ''' <summary>
    ''' A null code returns Nothing and creates nothing. brname is only used when a new branch has
    ''' to be created.
    ''' </summary>
    Shared Function forNameBankno(bankno As Integer, brname As String, brcode As String, ddx As MelreDorContext) As C_Bankbranches
        If brcode Is Nothing Then Return Nothing
        Dim br = C_Bankbranches.findBy(ddx, brcode, bankno)
        If br Is Nothing Then
            br = New C_Bankbranches
            br._ddx = ddx
            br.branchname = brname
            br.branchcode = brcode
            br.bankno = bankno
            ddx.BeginSave()
            ddx.Save(br)
            ddx.EndSave()
        End If
        Return br
    End Function


    Shared Function FindBranchNoByBranchCode(brcode As String, ddx As MelreDorContext) As Integer?
        Dim x = C_Bankbranches.findBy(ddx, brcode)
        If x Is Nothing Then Return Nothing
        Return x.bankbranchno
    End Function

    Shared Function findBy(ddx As MelreDorContext, brcode As String, Optional ByVal bankno As Integer? = Nothing) As C_Bankbranches
        If brcode Is Nothing Then Return Nothing 'cant find a blank branch

        ' Cut to 12 characters to match the column width, so a longer code still matches its
        ' stored, truncated form.
        brcode = Left(brcode, 12) '[branchcode] varchar(12)
        Dim l As New MelreDorQuery(Of C_Bankbranches)(ddx)
        l.addWhereStringInsensitive("branchcode", brcode)
        If bankno IsNot Nothing Then l.AddWhere("bankno", bankno)
        l.Run()
        If l.List.Count = 0 Then Return Nothing

        ' When bankno is omitted, the same code at several banks can match; the first row returned
        ' is used.
        Return l.List(0)
    End Function

    Function TransportID() As String Implements ITransportable.TransportID
        Dim b = bankno  'secure against only not null for this dbsearch
        Return If(b IsNot Nothing, TransportableHelper.CompoundIDBuild(branchcode, Bank.TransportID), TransportableHelper.CompoundIDBuild(branchcode, Nothing))
    End Function

    Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim l = TransportableHelper.CompoundIDParse(id)
        Dim brcode = l(0)
        Dim bankid = l(1)
        ' A compound ID with no bank part searches by branch code alone.
        If bankid Is Nothing Then
            Dim x = findBy(ddx, brcode)
            If x Is Nothing Then Return Nothing Else Return x.bankbranchno
        Else
            Dim nb = New C_Banks
            Dim bno = nb.GetLocalIDByTransportID(ddx, bankid)
            ' An unknown bank yields Nothing rather than a search across all banks.
            If bno Is Nothing Then Return Nothing
            Dim x = findBy(ddx, brcode, bno)
            If x Is Nothing Then Return Nothing Else Return x.bankbranchno
        End If
    End Function

    ReadOnly Property BankName As String
        Get
            ' Returns Nothing when no bank is linked.
            If bankno IsNot Nothing Then
                loadBank()
                Return Bank.description
            End If
            Return Nothing
        End Get
    End Property

End Class
End Namespace
