' Extends the generated GL account record with chart-of-accounts behaviour. It builds a ">"-joined
' path by walking parent accounts, and uses that path for c_path before each save, for bulk
' Maintenance and as the transport ID. It offers lookups and find-or-create by name or by
' delimited path, validation, a delete guard against configured default accounts, and
' debit-minus-credit balances read from gldetail. Balance figures and the transaction check are
' cached in fields: balances until recalcBalances overwrites them, and hasTransactions until
' ClearCache. Import resolves or creates the account chain from the path first, then loads
' dictionary fields and saves.
Imports melredor.DD
Imports AppCore
Imports System.ComponentModel
Imports melredor.Common

Namespace GL
Public Class Glaccount
    Inherits melredor.DD.GL.Glaccount
    Implements IDisplayText
    Implements IDetailObject(Of Glaccount)
    Implements ITransportable
    Implements ITransportableDictionary

    ''' <summary>
    ''' Sub-accounts linked through their parentaccno to this account; PropertyChanged loads it to
    ''' push a new account type down to every child.
    ''' </summary>
    Public WithEvents Children As MelreDorDetailBindingList(Of Glaccount, Glaccount) = New MelreDorDetailBindingList(Of Glaccount, Glaccount)("parentaccno", Me, Nothing)

    ''' <summary>
    ''' Holds the path from DisplayText once it has been computed; only DisplayText assigns it.
    ''' </summary>
    Private _displaytext As String = Nothing

    Private _warning As String

    ''' <summary>
    ''' Nothing means the transaction check has not run yet; ClearCache resets it to force a fresh
    ''' query.
    ''' </summary>
    Private _cache_hasTransactions As Boolean? = Nothing

    Private _isboolean As Boolean

    ''' <summary>
    ''' Opening figures stay 0 until recalcBalances sets them; without a fromdate they are reset to
    ''' 0.
    ''' </summary>
    Private _OpeningBalance As Decimal = 0
    Private _OpeningBalanceReconciled As Decimal = 0
    ''' <summary>
    ''' Nothing means the matching property computes an all-dates figure on first read;
    ''' recalcBalances fills them with figures up to its todate.
    ''' </summary>
    Private _Reconciled_Balance As Decimal? = Nothing
    Private _Unreconciled_Balance As Decimal? = Nothing
    Private _Balance As Decimal? = Nothing

    ''' <summary>
    ''' Binds the context used by later queries and saves, and makes the account postable by
    ''' default.
    ''' </summary>
    Public Overloads Sub Init(ByVal ddx As MelreDorContext)
        Me._ddx = ddx
        allowpost = True
    End Sub

    ''' <summary>
    ''' The type argument is matched against ACCTYPE as given, so it must be the stored type code.
    ''' </summary>
    Public Shared Function AllOfType(ByVal ddx As MelreDorContext, ByVal [type] As String) As BindingList(Of Glaccount)
        Dim qx = New MelreDorQuery(Of Glaccount)(ddx)
        qx.AddWhere("ACCTYPE", [type])
        qx.Run()
        Return qx.List
    End Function

    Public Shared Function All(ByVal ddx As MelreDorContext) As BindingList(Of Glaccount)
        Return ddx.All(Of Glaccount)()
    End Function

    Public Shared Function Banks(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of Glaccount)
        Dim qx = New MelreDorQuery(Of Glaccount)(ddx)
        qx.AddWhere("ACCTYPE", Glacctype.Bank)
        qx.Run()
        Return qx.List
    End Function

    Public Shared Function BanksAndCurrentAssets(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of Glaccount)
        Dim qx = New MelreDorQuery(Of Glaccount)(ddx)
        ' OrValue widens the ACCTYPE condition to Bank or AssetCurrent; the second AddWhere
        ' further limits the list to postable accounts.
        qx.AddWhere("ACCTYPE", Glacctype.Bank).OrValue(Glacctype.AssetCurrent)
        qx.AddWhere("allowpost", True)
        qx.Run()
        Return qx.List
    End Function

    Public Shared Function BanksCurrentAssetsCash(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of Glaccount)
        Dim qx = New MelreDorQuery(Of Glaccount)(ddx)
        ' Same as BanksAndCurrentAssets, with AssetCash also allowed as the type.
        qx.AddWhere("ACCTYPE", Glacctype.Bank).OrValue(Glacctype.AssetCurrent).OrValue(Glacctype.AssetCash)
        qx.AddWhere("allowpost", True)
        qx.Run()
        Return qx.List
    End Function

    ''' <summary>
    ''' Recursion ends at an account with no parent, or one whose parent is itself, and returns just
    ''' its description. Otherwise it returns the parent's path, then "&gt;", then the description.
    ''' For example Cheque under Bank under root Assets gives "Assets&gt;Bank&gt;Cheque".
    ''' </summary>
    Private Function _display(ByVal l As Glaccount) As String
        If Not l.parentaccno.HasValue Then Return l.description
        If l.parentaccno = l.accountno Then Return l.description
        l.loadParentacc(False, False)
        Return _display(l.Parentacc) & ">" & l.description
    End Function

    ''' <summary>
    ''' The first read computes the path and stores it in _displaytext; later reads return that
    ''' stored text.
    ''' </summary>
    Public ReadOnly Property DisplayText() As String Implements IDisplayText.DisplayText
        Get
            If Not _displaytext Is Nothing Then Return _displaytext
            Dim s = _display(Me)
            _displaytext = s
            Return s
        End Get
    End Property

    ''' <summary>
    ''' Rewrites c_path from DisplayText for every account, ordered by description, inside one save
    ''' batch. Any failure rolls the batch back and rethrows, so either all paths are written or
    ''' none. It returns the same list it saved.
    ''' </summary>
    Public Shared Function Maintenance(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of Glaccount)
        Dim qx = New MelreDorQuery(Of Glaccount)(ddx)
        qx.AddOrderBy("description")
        qx.Run()
        ddx.BeginSave(False, False, Nothing, Nothing)
        Try
            For Each acc As Glaccount In qx.List
                acc.c_path = acc.DisplayText
                ddx.Save(acc)
            Next
            ddx.EndSave(False)
        Catch
            ddx.RollbackTransaction()
            Throw
        End Try
        Return qx.List
    End Function

    Private Sub Glaccount_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        ' Calls _display directly rather than DisplayText, so the saved path is rebuilt from the
        ' current parent chain instead of the stored text.
        c_path = _display(Me)
    End Sub

    Property warning() As String
        Get
            Return _warning
        End Get
        Set(ByVal value As String)
            _warning = value
        End Set
    End Property

    ''' <summary>
    ''' Warns only for a sub-account whose type differs from its parent's type. A False result
    ''' leaves any earlier warning text in place.
    ''' </summary>
    Function hasWarnings() As Boolean
        If Me.parentaccno.HasValue Then
            Me.loadParentacc(True, False)
            If Me.Parentacc.acctypeno <> Me.acctypeno Then
                warning = Me.description & ": Main and subaccount not same type - subaccount will display under main account type on statements"
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks run in order and stop at the first failure, leaving exactly one message in _error.
    ''' The placeholder name "New Account" is rejected just like an empty one.
    ''' </summary>
    Public Overloads Function isValid() As Boolean
        ClearErrors()
        If String.IsNullOrWhiteSpace(Me.description) Then _error = "Description can't be empty" : Return False
        If Me.description = "New Account" Then _error = "Please rename New Account to something sensible" : Return False
        If Me.acctypeno Is Nothing Then _error = "Account Type not selected" : Return False
        If Not Me.vatdefaultno.HasValue Then _error = "Vat Default not selected" : Return False
        Return True
    End Function

    Public Sub ClearCache()
        _cache_hasTransactions = Nothing
    End Sub

    Public Overridable ReadOnly Property hasTransactions() As Boolean
        Get
            If _cache_hasTransactions.HasValue Then Return CBool(_cache_hasTransactions)
            ' True if any gldetail row uses this account or the configuration reports it as used;
            ' the answer is cached until ClearCache.
            _cache_hasTransactions = _ddx.Exists("gldetail", "accountno", accountno) Or _ddx.Config.CheckIsGLAccountUsed(accountno)
            Return CBool(_cache_hasTransactions)
        End Get
    End Property

    ''' <summary>
    ''' A root account is level 1 and each parent step adds 1, so Cheque under Bank under Assets is
    ''' level 3.
    ''' </summary>
    Private Function _level(ByVal l As Glaccount) As Integer
        If Not l.parentaccno.HasValue Then Return 1
        l.loadParentacc(False, False)
        Return _level(l.Parentacc) + 1
    End Function

    Public Overridable Function Level() As Integer
        Return _level(Me)
    End Function

    ''' <summary>
    ''' Blocks deletion by throwing when the account number equals any of these configured
    ''' default-account settings.
    ''' </summary>
    Private Sub Glaccount_BeforeDelete() Handles Me.BeforeDelete
        Dim list As New List(Of String)
        list.Add("gl.acc.vat.input")
        list.Add("gl.acc.vat.output")

        list.Add("gl.acc.dbcontrol")
        list.Add("gl.acc.crcontrol")

        list.Add("gl.acc.sales")
        list.Add("gl.acc.cos")
        list.Add("gl.acc.stock")
        list.Add("gl.acc.stockadj")


        list.Add("gl.acc.cashcontrol")
        list.Add("gl.acc.bank")
        list.Add("gl.acc.interest")
        list.Add("gl.acc.tillshortages")
        list.Add("gl.acc.baddebt")
        list.Add("gl.acc.profitloss")

        list.Add("gl.acc.loyalty")

        For Each s In list
            If _ddx.config.getConfigInt(s) = Me.accountno Then
                Throw New InvalidBizException("Can't delete GL account that is set as default account under Account Defaults")
            End If
        Next
    End Sub

    Private Sub Glaccount_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' Choosing a parent copies the parent's account type and VAT default into this account.
        ' VAT is assigned after the type, so the parent's VAT value is the one left even if the
        ' type change applies the type's default.
        If e.PropertyName = "parentaccno" And Me.parentaccno.HasValue Then
            Me.loadParentacc(False, False)
            Me.acctypeno = Me.Parentacc.acctypeno
            Me.vatdefaultno = Me.Parentacc.vatdefaultno
        End If
        ' A Bank type turns reconciliation on, but other types do not turn it off. The new type is
        ' then copied to every loaded child.
        If e.PropertyName = "acctypeno" And Not Me.acctypeno Is Nothing Then
            Me.loadAcctype(False, False)
            If Me.Acctype.acctype = Glacctype.Bank Then
                reconcilable = True
            End If

            Me.Children.Load(Nothing, False)
            For Each ch In Me.Children
                ch.acctypeno = Me.acctypeno
            Next
        End If
        ' Runs on every acctypeno change and replaces the VAT default with the type's default VAT
        ' code.
        If e.PropertyName = "acctypeno" Then
            Me.loadAcctype(False, False)
            Me.vatdefaultno = Me.Acctype.DefaultVAT.vatno
        End If
        If e.PropertyName = "description" Then
            ' Updates c_path when the description changes, using the DisplayText property.
            Me.c_path = DisplayText
        End If
    End Sub

    ''' <summary>
    ''' Lets the detail list attach a child to this account as its parent.
    ''' </summary>
    Public Sub setParent(ByVal ob As Glaccount) Implements IDetailObject(Of Glaccount).setParent
        setParentacc(ob)
    End Sub

    Public Property IsBoolean() As Boolean
        Get
            Return _isboolean
        End Get
        Set(ByVal value As Boolean)
            _isboolean = value
            PropertyHasChanged("IsBoolean")
        End Set
    End Property

    ''' <summary>
    ''' Sums debit minus credit over this account's gldetail rows. A datum keeps rows dated on or
    ''' before that day, and isreconciled keeps only reconciled or only unreconciled rows; Nothing
    ''' for either drops that filter. Debits 500 and credits 200 give 300, and a null result gives
    ''' 0.
    ''' </summary>
    Public Function BalanceAtDate(ByVal ddx As MelreDorContext, ByVal datum As DateTime?, ByVal isreconciled As Boolean?) As Decimal
        Dim bal As Decimal?
        Dim qx = New MelreDorQuery(Of Gldetail)(ddx)
        qx.AddWhere("accountno", accountno)
        If datum.HasValue Then
            qx.AddWhereDate("gldate", "<=", datum.Value)
        End If
        If isreconciled.HasValue Then
            qx.AddWhere("reconciled", isreconciled.Value)
        End If
        bal = CType(qx.CustomSelectScalar("coalesce(sum(debit),0)-coalesce(sum(credit),0)"), Decimal?)
        If bal.HasValue Then Return bal.Value
        Return 0D
    End Function

    ''' <summary>
    ''' Closing figures are taken at todate only; fromdate affects just the opening figures. The
    ''' three closing fields are written directly, so change notice is raised by hand below.
    ''' </summary>
    Public Overridable Sub recalcBalances(ByVal ddx As MelreDorContext, ByVal fromdate As DateTime?, ByVal todate As DateTime?)
        _Reconciled_Balance = BalanceAtDate(ddx, todate, True)
        _Unreconciled_Balance = BalanceAtDate(ddx, todate, False)
        _Balance = BalanceAtDate(ddx, todate, Nothing)
        If fromdate.HasValue Then
            ' Opening uses the day before fromdate, so rows dated on fromdate count in the period,
            ' not in the opening balance.
            fromdate = fromdate.Value.AddDays(-1)
            OpeningBalance = BalanceAtDate(ddx, fromdate, Nothing)
            OpeningBalanceReconciled = BalanceAtDate(ddx, fromdate, True)
        Else
            OpeningBalance = 0D
            OpeningBalanceReconciled = 0D
        End If
        PropertyHasChanged("Balance")
        PropertyHasChanged("Unreconciled_Balance")
        PropertyHasChanged("Reconciled_Balance")
    End Sub

    Public Property OpeningBalance() As Decimal
        Get
            Return _OpeningBalance
        End Get
        Set(ByVal value As Decimal)
            _OpeningBalance = value
            PropertyHasChanged("OpeningBalance")
        End Set
    End Property

    Public Property OpeningBalanceReconciled() As Decimal
        Get
            Return _OpeningBalanceReconciled
        End Get
        Set(ByVal value As Decimal)
            _OpeningBalanceReconciled = value
            PropertyHasChanged("OpeningBalanceReconciled")
        End Set
    End Property

    Public ReadOnly Property OpeningBalanceDifference() As Decimal
        Get
            ' The part of the opening balance not yet reconciled: an opening of 1000 with 750
            ' reconciled gives 250.
            Return OpeningBalance - OpeningBalanceReconciled
        End Get
    End Property

    Public Overridable ReadOnly Property Reconciled_Balance() As Decimal
        Get
            If _Reconciled_Balance.HasValue Then Return CDec(_Reconciled_Balance)
            ' With no value from recalcBalances it sums all dates for reconciled rows only, then
            ' caches that result.
            Dim v As Decimal? = _ddx.getSQLvalueDecimal("SELECT coalesce(sum(debit),0)-coalesce(sum(credit),0) FROM gldetail WHERE reconciled = 1 AND accountno = " & accountno)
            If Not v.HasValue Then v = 0D
            _Reconciled_Balance = v
            Return CDec(_Reconciled_Balance)
        End Get
    End Property

    Public Overridable ReadOnly Property Unreconciled_Balance() As Decimal
        Get
            If _Unreconciled_Balance.HasValue Then Return CDec(_Unreconciled_Balance)
            ' Same as Reconciled_Balance but over rows with reconciled = 0.
            Dim v As Decimal? = _ddx.getSQLvalueDecimal("SELECT coalesce(sum(debit),0)-coalesce(sum(credit),0) FROM gldetail WHERE reconciled = 0 AND accountno = " & accountno)
            If Not v.HasValue Then v = 0D
            _Unreconciled_Balance = v
            Return CDec(_Unreconciled_Balance)
        End Get
    End Property

    Public Overridable ReadOnly Property Balance() As Decimal
        Get
            If _Balance.HasValue Then Return CDec(_Balance)
            ' With no value from recalcBalances it sums every gldetail row for this account, then
            ' caches that result.
            Dim v As Decimal? = _ddx.getSQLvalueDecimal("SELECT coalesce(sum(debit),0)-coalesce(sum(credit),0) FROM gldetail WHERE  accountno = " & accountno)
            If Not v.HasValue Then v = 0D
            _Balance = v
            Return CDec(_Balance)
        End Get
    End Property

    Public Shared Function FindByNameDelim(ByVal ddx As MelreDorContext, ByVal name As String, ByVal delim As Char, _
                                           Optional ByVal rootparentno As Integer? = Nothing) As Glaccount
        ' Walks the path one level at a time, trimming each name and looking it up under the
        ' previous level's account. The first level is looked up under rootparentno. "Assets >
        ' Bank" finds Assets, then Bank beneath it, and any missing level returns Nothing.
        Dim vs() As String = name.Split(delim)
        Dim acc As Glaccount = Nothing
        Dim pno As Integer? = rootparentno
        For Each n As String In vs
            n = n.Trim
            acc = Glaccount.FindByName(ddx, n, pno)
            If acc Is Nothing Then Return Nothing
            pno = acc.accountno
        Next
        Return acc
    End Function

    ''' <summary>
    ''' Same walk as FindByNameDelim, but forName creates and saves each missing level, so the
    ''' deepest account always comes back. Newly created levels get no account type.
    ''' </summary>
    Public Shared Function forNameDelimCreate(ByVal ddx As MelreDorContext, ByVal name As String, ByVal delim As Char, _
                                           Optional ByVal rootparentno As Integer? = Nothing) As Glaccount
        Dim vs() As String = name.Split(delim)
        Dim acc As Glaccount = Nothing
        Dim pno As Integer? = rootparentno
        For Each n As String In vs
            n = n.Trim
            acc = Glaccount.forName(ddx, n, pno, Nothing)
            pno = acc.accountno
        Next
        Return acc
    End Function


    Public Shared Function FindByPathName(ByVal ddx As MelreDorContext, ByVal cpath As String) As Glaccount
        If String.IsNullOrEmpty(cpath) Then Return Nothing
        Dim qx = New MelreDorQuery(Of Glaccount)(ddx)
        ' Case-insensitive match on the stored path; when several rows match, the first one
        ' returned is used.
        qx.addWhereStringInsensitive("c_path", cpath)
        qx.Run()
        If qx.List.Count = 0 Then Return Nothing
        Return qx.List(0)
    End Function

    Public Shared Function FindByName(ByVal ddx As MelreDorContext, ByVal name As String, ByVal parentaccno As Integer?) As Glaccount
        Dim qx = New MelreDorQuery(Of Glaccount)(ddx)
        ' Names only need to be unique within one parent, so the parent is part of the lookup.
        qx.addWhereStringInsensitive("description", name)
        qx.AddWhere("parentaccno", parentaccno)
        qx.Run()
        If qx.List.Count = 0 Then Return Nothing
        Return qx.List(0)
    End Function

    ''' <summary>
    ''' Find-or-create: a new account gets Init (postable), the name, the parent and an optional
    ''' type, and is saved at once so its accountno is available to callers.
    ''' </summary>
    Public Shared Function forName(ByVal ddx As MelreDorContext, ByVal name As String, Optional ByVal parentaccno As Integer? = Nothing, Optional ByVal acctype As String = Nothing) As Glaccount

        Dim o = FindByName(ddx, name, parentaccno)
        If o Is Nothing Then
            o = New Glaccount()
            o.Init(ddx)
            o.description = name
            o.parentaccno = parentaccno
            If Not String.IsNullOrEmpty(acctype) Then
                o.acctypeno = acctype
            End If
            ddx.Save(o)
        End If
        Return o
    End Function

    Public Shared Function FindByAccountcode(ByVal ddx As MelreDorContext, ByVal accountcode As String) As Glaccount
        Dim qx = New MelreDorQuery(Of Glaccount)(ddx)
        qx.AddWhere("accountcode", accountcode)
        qx.Run()
        If qx.List.Count = 0 Then Return Nothing
        Return qx.List(0)
    End Function

    Public ReadOnly Property AccountTypeDescription() As String
        Get
            Dim s As String
            Try
                ' Shows "[NotSet]" when no type is chosen and "[ERR]" if loading the type fails,
                ' so this property never throws.
                If Me.acctypeno Is Nothing Then Return "[NotSet]"
                Me.loadAcctype(False, False)
                s = Me.Acctype.description
            Catch ex As Exception
                s = "[ERR]"
            End Try
            Return s
        End Get
    End Property

    Public Function TransportID() As String Implements ITransportable.TransportID
        ' The ">" path identifies the account across databases, and GetLocalIDByTransportID splits
        ' on the same character.
        Return _display(Me)
    End Function

    Public Function GetLocalIDByTransportID(ByVal ddx As MelreDorContext, ByVal id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim x As Glaccount = Glaccount.FindByNameDelim(ddx, id, ">"c, Nothing)
        If x Is Nothing Then Return Nothing
        Return x.accountno
    End Function

    Public Function GetTransportableDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        ' Adds the type's and VAT code's transport IDs and the path to the base fields, so links
        ' can be matched again by name in another database.
        Dim d = TransportDictionary(Of Glaccount)(Me)
        If Me.acctypeno IsNot Nothing Then
            Me.loadAcctype(False, False)
            d("[acctype.id]") = Me.Acctype.TransportID
        End If
        If Me.vatdefaultno.HasValue Then
            Me.loadVatdefault(False, False)
            d("[vat.id]") = Me.Vatdefault.TransportID
        End If
        d("[account.path]") = Me.DisplayText
        Return d
    End Function

    Public Shared Function CreateForTransportable(ByVal ddx As MelreDorContext, ByVal id As String, ByVal d As System.Collections.Generic.Dictionary(Of String, Object)) As Glaccount
        ' The account chain is created or found first, then the dictionary values are laid over
        ' the deepest account and it is saved a second time.
        Dim o As Glaccount = Glaccount.forNameDelimCreate(ddx, id, ">"c, Nothing)
        o._ddx = ddx
        o.LoadFromTransportableDictionary(d)
        ddx.Save(o)
        Return o
    End Function

    Public Sub LoadFromTransportableDictionary(ByVal d As System.Collections.Generic.Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        ' Base fields load first. The type and VAT references are then resolved by transport ID,
        ' and an ID that cannot be found throws instead of leaving the field empty.
        BaseLoadFromTransportableDictionary(Me, d)

        If d.ContainsKey("[acctype.id]") Then
            Dim id As Object = (New Glacctype).GetLocalIDByTransportID(_ddx, d("[acctype.id]"))
            Me.acctypeno = id
            If String.IsNullOrEmpty(Me.acctypeno) Then
                Throw New Exception(String.Format("Acctype {0} Not Found", d("[acctype.id]")))
            End If
        End If

        If d.ContainsKey("[vat.id]") Then
            Dim id As Object = (New Common.C_Vattable).GetLocalIDByTransportID(_ddx, d("[vat.id]"))
            Me.vatdefaultno = id

            If Not Me.vatdefaultno.HasValue Then
                Throw New Exception(String.Format("vatdefault {0} Not Found", d("[vat.id]")))
            End If
        End If
    End Sub

End Class
End Namespace
