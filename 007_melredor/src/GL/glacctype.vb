' Extends the generated GL account-type record with lookups and a catalogue of account-type codes.
' Shared lookup functions find a type by access key, description or code through a
' MelreDorContext, and forAccess translates short access names into the codes defined below. Each
' code is a shared read-only string property, and the All* properties gather those codes into
' report groups, some built from other groups. Instance members use the record's accountingtype
' letter (A, E, L, X, I) to choose a description and VAT options, and the acctype code is the
' transport identifier.
Imports System.ComponentModel
Imports melredor.Common


Namespace GL
Public Class Glacctype
    Inherits DD.GL.Glacctype
    Implements ITransportable

    ''' <summary>
    ''' Matches the accesskey property exactly and returns the first hit, or Nothing when no type
    ''' carries that key; when several share a key, the one returned depends on the order
    ''' AllWhereProp yields them.
    ''' </summary>
    Public Shared Function _access(ddx As MelreDorContext, ByRef accesskey As String) As Glacctype
        Dim l = ddx.AllWhereProp(Of Glacctype)("accesskey", accesskey)
        If l.Count = 0 Then Return Nothing
        Return l(0)
    End Function

    ''' <summary>
    ''' Maps a four-letter access name to an account-type code; input is lower-cased and trimmed
    ''' first, so " BANK " becomes "bank" and yields the Bank code, while any name missing from the
    ''' table yields Nothing.
    ''' </summary>
    Public Shared Function forAccess(accesstype As String) As String
        accesstype = accesstype.ToLowerInvariant.Trim() ' normalise

        ' The table is rebuilt on each call; keys are lower-cased to match the normalised input,
        ' e.g. "rCos" is stored as "rcos" and maps to CostOfSales.
        Dim x As New Dictionary(Of String, String)
        x("Bank".ToLowerInvariant()) = Glacctype.Bank
        x("CapA".ToLowerInvariant()) = Glacctype.CapitalEquity
        x("CurA".ToLowerInvariant()) = Glacctype.AssetCurrent
        x("Expe".ToLowerInvariant()) = Glacctype.ExpenseOperating
        x("Fixa".ToLowerInvariant()) = Glacctype.AssetFixed
        x("LiaC".ToLowerInvariant()) = Glacctype.LiabilityCurrent
        x("LiaL".ToLowerInvariant()) = Glacctype.LiabilityLongTerm
        x("rCos".ToLowerInvariant()) = Glacctype.CostOfSales
        x("Sale".ToLowerInvariant()) = Glacctype.Sales

        If x.ContainsKey(accesstype) Then Return x(accesstype)
        Return Nothing
    End Function


    ''' <summary>
    ''' Loads the type whose key is the given code; the result for an unknown code is whatever Load
    ''' returns.
    ''' </summary>
    Public Shared Function forCode(ddx As melredor.MelreDorContext, ByVal c As String) As Glacctype
        Return ddx.Load(Of Glacctype)(c)
    End Function

    Public Shared Function findByName(ddx As MelreDorContext, name As String) As Glacctype
        ' Null or empty names return Nothing before any query runs.
        If String.IsNullOrEmpty(name) Then Return Nothing
        name = name.Trim() ' trim data

        Dim q As New MelreDorQuery(Of Glacctype)(ddx)
        ' Matches the description column ignoring case, so "bank charges" finds "Bank Charges";
        ' only the first row of the result is returned.
        q.addWhereStringInsensitive("description", name)

        q.Run()

        If q.List.Count = 0 Then Return Nothing
        Return q.List(0)
    End Function

    ''' <summary>
    ''' Accounting-type letters that belong on the balance sheet, the same three letters
    ''' List_AssetEquityLiability filters on; a new list is built on each read, so changing it
    ''' affects no other caller.
    ''' </summary>
    Public Shared ReadOnly Property AccountingTypes_Balanceshett As List(Of String)
        Get
            Return New List(Of String)({"A", "E", "L"})
        End Get
    End Property

    ''' <summary>
    ''' Opens its own context through Main.newMelreDorContext on every read and returns all types
    ''' whose ACCOUNTINGTYPE is A, E or L; each access runs the query again.
    ''' </summary>
    Public Shared ReadOnly Property List_AssetEquityLiability As MelreDorBindingList(Of Glacctype)
        Get
            Dim ddx = Main.newMelreDorContext()
            Dim q = ddx.NewQuery(Of Glacctype)()
            q.AddWhere("ACCOUNTINGTYPE", "A").OrValue("E").OrValue("L")
            q.Run()
            Return q.List
        End Get
    End Property
    ''' <summary>
    ''' Same pattern for the profit-and-loss side: expense (X) and income (I) types, queried afresh
    ''' on each read.
    ''' </summary>
    Public Shared ReadOnly Property List_ExpenseIncome As MelreDorBindingList(Of Glacctype)
        Get
            Dim ddx = Main.newMelreDorContext()
            Dim q = ddx.NewQuery(Of Glacctype)()
            q.AddWhere("ACCOUNTINGTYPE", "X").OrValue("I")
            q.Run()
            Return q.List
        End Get
    End Property
    '   AssetI
    ' AssetCA
    'CosLab
    'CosDir
    'IncNO


    Public Shared ReadOnly Property AssetInventory As String
        Get
            Return "AssetI"
        End Get
    End Property


    ''' <summary>
    ''' Fixed assets use the non-current code "AssetNC"; forAccess maps "Fixa" here, and
    ''' AllFixedAsset and AllAssets both list it first.
    ''' </summary>
    Public Shared ReadOnly Property AssetFixed As String
        Get
            Return "AssetNC"
        End Get
    End Property

    Public Shared ReadOnly Property AssetCGT As String
        Get
            Return "AssetCGT"
        End Get
    End Property

    Public Shared ReadOnly Property AssetIntangible As String
        Get
            Return "AssetInt"
        End Get
    End Property


    Public Shared ReadOnly Property Bank As String
        Get
            Return "Bank"
        End Get
    End Property

    ''' <summary>
    ''' Returns the same "AssetI" code as AssetInventory, so a comparison against either property
    ''' gives the same answer.
    ''' </summary>
    Public Shared ReadOnly Property Stock As String
        Get
            Return "AssetI"
        End Get
    End Property

    ''' <summary>
    ''' Target of the "Expe" access name; AllOperatingExpenses groups it with depreciation and fixed
    ''' operating expenses.
    ''' </summary>
    Public Shared ReadOnly Property ExpenseOperating As String
        Get
            Return "ExpeOP"
        End Get
    End Property
    Public Shared ReadOnly Property ExpenseOperatingFixed As String
        Get
            Return "ExpeOPF"
        End Get
    End Property

    '   ExpeIT

    Public Shared ReadOnly Property ExpenseIncomeTax As String
        Get
            ' Not included in any of the All* groups below, so code that filters by those groups
            ' must test for it separately.
            Return "ExpeIT"
        End Get
    End Property
    '    ExpeInt
    Public Shared ReadOnly Property ExpenseInterest As String
        Get
            Return "ExpeInt"
        End Get
    End Property
    '   ExpeOT
    Public Shared ReadOnly Property ExpenseOther As String
        Get
            Return "ExpeOT"
        End Get
    End Property

    '   ExpeDep
    Public Shared ReadOnly Property ExpenseDepreciation As String
        Get
            Return "ExpeDep"
        End Get
    End Property

    '     ExpeNOP
    Public Shared ReadOnly Property ExpenseNonOperating As String
        Get
            Return "ExpeNOP"
        End Get
    End Property

    '      IncOPSales
    Public Shared ReadOnly Property Sales As String
        Get
            Return "IncOPSales"
        End Get
    End Property


    ''' <summary>
    ''' The general cost-of-sales code is plain "COS", unlike its labour and material siblings; all
    ''' three make up AllCostOfSales.
    ''' </summary>
    Public Shared ReadOnly Property CostOfSales As String
        Get
            Return "COS"
        End Get
    End Property

    '     CosLab
    Public Shared ReadOnly Property CostOfSalesDirectLabour As String
        Get
            Return "CosLab"
        End Get
    End Property

    '      CosDir
    Public Shared ReadOnly Property CostOfSalesDirectMaterial As String
        Get
            Return "CosDir"
        End Get
    End Property

    '           LiabCTa


    Public Shared ReadOnly Property LiabilityTax As String
        Get
            Return "LiabCTa"
        End Get
    End Property

    ''' <summary>
    ''' Target of the "LiaC" access name; AllCurrentLiabilities groups it with tax, payables,
    ''' leases, notes and dividends.
    ''' </summary>
    Public Shared ReadOnly Property LiabilityCurrent As String
        Get
            Return "LiabC"
        End Get
    End Property

            ''' <summary>
            ''' The only long-term liability code: LongTermLiabilities holds just this one, and
            ''' AllLiabilities adds it to the current ones.
            ''' </summary>
            Public Shared ReadOnly Property LiabilityLongTerm As String
        Get
            Return "LiabL"
        End Get
    End Property

        Public Shared ReadOnly Property LiabilityDividends As String
        Get
            Return "LiabCDi"
        End Get
    End Property

       Public Shared ReadOnly Property LiabilityLeases As String
        Get
            Return "LiabCLe"
        End Get
    End Property

       Public Shared ReadOnly Property LiabilityNotes As String
        Get
            Return "LiabCN"
        End Get
    End Property
    '   LiabCDi
    '  LiabCLe

    '    liabcn
    '   AssetC
    ' AssetCA
    'IncOP
    'IncNT
    'IncF
    'IncD
    'IncDF
    'IncAGL
    'Cap
    'CapR
    'CapAP
    'CapPS
    'COS

    Public Shared ReadOnly Property AssetCurrent As String
        Get
            ' Target of the "CurA" access name and first entry of AllCurrentAsset.
            Return "AssetC"
        End Get
    End Property

    ''' <summary>
    ''' Cash appears with Bank in both AllCashAndEquiv and AllLiquidAsset.
    ''' </summary>
    Public Shared ReadOnly Property AssetCash As String
        Get
            Return "AssetCA"
        End Get
    End Property

    'AssetAccRec

    Public Shared ReadOnly Property IncomeOperating As String
        Get
            Return "IncOP"
        End Get
    End Property

    Public Shared ReadOnly Property IncomeNotTaxable As String
        Get
            Return "IncNT"
        End Get
    End Property

    Public Shared ReadOnly Property IncomeNonOperating As String
        Get
            Return "IncNO"
        End Get
    End Property

    Public Shared ReadOnly Property IncomeForeign As String
        Get
            Return "IncF"
        End Get
    End Property

    Public Shared ReadOnly Property IncomeDividendsForeign As String
        Get
            Return "IncDF"
        End Get
    End Property

    Public Shared ReadOnly Property IncomeDividends As String
        Get
            Return "IncD"
        End Get
    End Property

    Public Shared ReadOnly Property IncomeAssetDisposal As String
        Get
            Return "IncAGL"
        End Get
    End Property

    ''' <summary>
    ''' Target of the "CapA" access name and first member of AllOwnersEquity.
    ''' </summary>
    Public Shared ReadOnly Property CapitalEquity As String
        Get
            Return "Cap"
        End Get
    End Property
    Public Shared ReadOnly Property CapitalRetainedEarnings As String
        Get
            Return "CapR"
        End Get
    End Property

    ''' <summary>
    ''' The common-stock code "CapAP" and the preferred paid-in code "CapApp" differ only by one
    ''' trailing letter, so take care when matching codes by hand.
    ''' </summary>
    Public Shared ReadOnly Property CapitalCommonStock As String
        Get
            Return "CapAP"
        End Get
    End Property

    'CapApp

    Public Shared ReadOnly Property CapitalPreferredPaidIn As String
        Get
            Return "CapApp"
        End Get
    End Property
    Public Shared ReadOnly Property CapitalPreferredStock As String
        Get
            Return "CapPS"
        End Get
    End Property

    Public Shared ReadOnly Property AssetAccountsReceivable As String
        Get
            Return "AssetAccRec"
        End Get
    End Property

    Public Shared ReadOnly Property LiabilityAccountsPayable As String
        Get
            Return "LiabAccPay"
        End Get
    End Property


    ''' <summary>
    ''' DefaultVAT treats an account of this type as VAT not applicable whatever its accounting
    ''' letter, and the code belongs to no group below.
    ''' </summary>
    Public Shared ReadOnly Property PLTransfer As String
        Get
            Return "PLtransfer"
        End Get
    End Property

    ''' <summary>
    ''' Combines sales, the six non-operating income codes and operating income into eight codes, in
    ''' that order.
    ''' </summary>
    Public Shared ReadOnly Property AllIncome As String()
        Get
            Dim r As New List(Of String)
            r.AddRange(Glacctype.AllSales)
            r.AddRange(Glacctype.AllNonOperatingIncome)
            r.Add(Glacctype.IncomeOperating)

            Return r.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Concatenates cost of sales, non-operating and operating expenses, three codes each, giving
    ''' nine codes.
    ''' </summary>
    Public Shared ReadOnly Property AllExpenses As String()
        Get
            Dim r As New List(Of String)
            r.AddRange(AllCostOfSales)
            r.AddRange(AllNonOperatingExpenses)
            r.AddRange(AllOperatingExpenses)
            Return r.ToArray
        End Get
    End Property

    Public Shared ReadOnly Property AllSales As String()
        Get
            Return {Glacctype.Sales}
        End Get
    End Property

    Public Shared ReadOnly Property AllOperatingExpenses As String()
        Get
            Return {Glacctype.ExpenseOperating, Glacctype.ExpenseDepreciation, Glacctype.ExpenseOperatingFixed}
        End Get
    End Property
    Public Shared ReadOnly Property AllNonOperatingExpenses As String()
        Get
            Return {Glacctype.ExpenseNonOperating, Glacctype.ExpenseOther, Glacctype.ExpenseInterest}
        End Get
    End Property

    Public Shared ReadOnly Property AllNonOperatingIncome As String()
        Get
            Return {Glacctype.IncomeNonOperating, Glacctype.IncomeNotTaxable, Glacctype.IncomeForeign, Glacctype.IncomeDividends, Glacctype.IncomeDividendsForeign, Glacctype.IncomeAssetDisposal}
        End Get
    End Property

    Public Shared ReadOnly Property AllCostOfSales As String()
        Get
            Return {
                Glacctype.CostOfSales,
                Glacctype.CostOfSalesDirectLabour,
                Glacctype.CostOfSalesDirectMaterial
}
        End Get
    End Property

    Public Shared ReadOnly Property AllInventory As String()
        Get
            Return {AssetInventory}
        End Get
    End Property

    Public Shared ReadOnly Property AllCashAndEquiv As String()
        Get
            Return {Bank, AssetCash}
        End Get
    End Property

    ''' <summary>
    ''' AllCashAndEquiv and AllLiquidAsset are both subsets of this list.
    ''' </summary>
    Public Shared ReadOnly Property AllCurrentAsset As String()
        Get
            'Returns all Current assets including Cash and Inventory
            Return {Glacctype.AssetCurrent, Glacctype.AssetInventory, Bank, AssetCash, AssetAccountsReceivable}
        End Get
    End Property

    ''' <summary>
    ''' Equals AllCashAndEquiv plus accounts receivable; inventory and the general current-asset
    ''' code are left out.
    ''' </summary>
    Public Shared ReadOnly Property AllLiquidAsset As String()
        Get
            'Returns all Liquid assets
            Return {Bank, AssetCash, AssetAccountsReceivable}
        End Get
    End Property

    Public Shared ReadOnly Property AllFixedAsset As String()
        Get
            Return {Glacctype.AssetFixed, Glacctype.AssetCGT, Glacctype.AssetIntangible}
        End Get
    End Property

    ''' <summary>
    ''' Lists AllFixedAsset followed by AllCurrentAsset, eight codes; the codes are written out
    ''' rather than combined, so a code added to either group must be added here too.
    ''' </summary>
    Public Shared ReadOnly Property AllAssets As String()
        Get
            Return {Glacctype.AssetFixed, Glacctype.AssetCGT, Glacctype.AssetIntangible, Glacctype.AssetCurrent, Glacctype.AssetInventory, Bank, AssetCash, AssetAccountsReceivable}
        End Get
    End Property

    Public Shared ReadOnly Property AllCurrentLiabilities As String()
        Get
            Return {Glacctype.LiabilityCurrent, Glacctype.LiabilityTax, Glacctype.LiabilityAccountsPayable, Glacctype.LiabilityLeases, Glacctype.LiabilityNotes, Glacctype.LiabilityDividends}
        End Get
    End Property

    ''' <summary>
    ''' AllCurrentLiabilities with LiabilityLongTerm inserted as the third entry, seven codes, kept
    ''' by hand like AllAssets.
    ''' </summary>
    Public Shared ReadOnly Property AllLiabilities As String()
        Get
            Return {Glacctype.LiabilityCurrent, Glacctype.LiabilityTax, Glacctype.LiabilityLongTerm, Glacctype.LiabilityAccountsPayable, Glacctype.LiabilityLeases, Glacctype.LiabilityNotes, Glacctype.LiabilityDividends}
        End Get
    End Property

    Public Shared ReadOnly Property AllOwnersEquity As String()
        Get
            Return {Glacctype.CapitalEquity, Glacctype.CapitalRetainedEarnings, Glacctype.CapitalCommonStock, Glacctype.CapitalPreferredPaidIn, Glacctype.CapitalPreferredStock}
        End Get
    End Property

    Public Shared ReadOnly Property LongTermLiabilities As String()
        Get
            Return {Glacctype.LiabilityLongTerm}
        End Get
    End Property


    ''' <summary>
    ''' Picks the default VAT row from the accounting letter: expense gets normal input, income
    ''' normal output, and equity or any other letter gets not applicable. The PLTransfer test runs
    ''' first, so an X-type account whose acctype is "PLtransfer" still gets not applicable.
    ''' </summary>
    Public ReadOnly Property DefaultVAT As Common.C_Vattable
        Get
            If Me.acctype = Glacctype.PLTransfer Then Return C_Vattable.NotApplicable(_ddx)

            If Me.accountingtype = "X" Then
                Return C_Vattable.NormalInput(_ddx)
            ElseIf Me.accountingtype = "E" Then
                Return C_Vattable.NotApplicable(_ddx)
            ElseIf Me.accountingtype = "I" Then
                Return C_Vattable.NormalOutput(_ddx)
            End If
            Return C_Vattable.NotApplicable(_ddx)
        End Get
    End Property

    ''' <summary>
    ''' Maps the single accounting letter to a display word; an unknown or missing letter falls
    ''' through to "Other".
    ''' </summary>
    Public ReadOnly Property AccountingTypeDescription As String
        Get
            If Me.accountingtype = "X" Then Return "Expense"
            If Me.accountingtype = "E" Then Return "Equity"
            If Me.accountingtype = "I" Then Return "Income"
            If Me.accountingtype = "A" Then Return "Asset"
            If Me.accountingtype = "L" Then Return "Liability"

            Return "Other"
        End Get
    End Property

    ''' <summary>
    ''' Limits VAT choices by accounting letter: expense and equity allow input and exempt rates,
    ''' income allows output and exempt, and every other letter, including A and L, gets all rates.
    ''' </summary>
    Public Function AllowedVatTypes(ddx As MelreDorContext) As BindingList(Of C_Vattable)
        Dim r As New BindingList(Of C_Vattable)


        If Me.accountingtype = "X" Then
            r = C_Vattable.InputAndExempt(ddx, Nothing)
        ElseIf Me.accountingtype = "E" Then
            r = C_Vattable.InputAndExempt(ddx, Nothing)
        ElseIf Me.accountingtype = "I" Then
            r = C_Vattable.OutputAndExempt(ddx, Nothing)
        Else
            r = C_Vattable.All(ddx, Nothing)
        End If

        Return r
    End Function

    ''' <summary>
    ''' The acctype code is the identifier this record carries for ITransportable.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return Me.acctype
    End Function

    ''' <summary>
    ''' Resolves an incoming transport ID by loading the type with that code and returning its
    ''' acctype, so the local ID is the code itself.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim r = Glacctype.forCode(ddx, id)
        Return r.acctype
    End Function


End Class
End Namespace
