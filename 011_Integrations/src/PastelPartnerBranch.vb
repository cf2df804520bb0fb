' Imports store records and general-ledger parameters from a PastelPartner export into branches,
' warehouses and accounting periods. Run hands each ACCSTORE record to Import and each ACCPRMGL
' record to ImportGLParameters, and each handler first fills a nested field class from the
' delivered string array with FillStruct. Import creates or reuses a branch and a warehouse for
' each store code, records both against that code with setMapping, and then links the warehouse to
' the branch with a second save. ImportGLParameters renames the default branch after the company
' and builds two 13-period AccountingPeriods tables, which it stores with setObject under
' "thisyear" and "lastyear". A counter local to Run is shared with the ACCSTORE lambda and decides
' which store record takes over the default branch.
Imports Integrations.PastelPartner
Imports melredor
Imports melredor.Common
Imports melredor.Components
Imports AppCore.Utils

''' <summary>
''' Keeps no instance state of its own; the only state carried from one record to the next is Run's
''' local counter, plus whatever setMapping and setObject keep.
''' </summary>
Public Class PastelPartnerBranch : Inherits PastelPartnerBase
    ''' <summary>
    ''' Overrides the base Name with the fixed text "Branch"; any code that reads Name through the
    ''' base class sees this value.
    ''' </summary>
    Public Overrides Property Name As String = "Branch"


    ''' <summary>
    ''' Handles one ACCSTORE record. storecount is the 1-based position of the record in Run's
    ''' delivery sequence, and records that exit early still count. Only position 1 writes onto the
    ''' default branch and its warehouse; every later new code gets a freshly built branch and
    ''' warehouse. The branch is saved, then the warehouse, then the branch again, because the
    ''' warehouse number the branch must hold is read only after the warehouse is saved.
    ''' </summary>
    Private Sub Import(ddx As MelreDorContext, bits As String(), storecount As Integer)
        'import all new or changed
        Dim ACCSTORE As New ACCSTORE
        ' Of the fields FillStruct fills from bits, only Code and Description are read below.
        FillStruct(bits, ACCSTORE)

        ' A store code that already has a C_Branches mapping is skipped entirely, so a rerun
        ' neither duplicates the branch nor updates its names or warehouse from a changed
        ' description. The skip comes before anything is saved, yet Run still advances its counter
        ' afterwards: if the first delivered store is already mapped, no record in that run lands
        ' on the default branch.
        If hasLocalID(Of C_Branches)(ACCSTORE.Code) Then Exit Sub


        Dim DDBRANCH As New C_Branches
        ' For the first record the newly constructed C_Branches is discarded and the context's
        ' default branch is edited in place, so the first store's code and description end up on
        ' the existing default branch rather than on a new one.
        If (storecount = 1) Then
            DDBRANCH = ddx.DefaultBranch
        End If


        ' branch_name joins code and description with one space, e.g. Code "01" and Description
        ' "Head Office" give "01 Head Office"; an empty or Nothing Description leaves "01 " with a
        ' trailing space. Registered and trading names take the description alone.
        DDBRANCH.branch_name = ACCSTORE.Code & " " & ACCSTORE.Description
        DDBRANCH.registeredname = ACCSTORE.Description
        DDBRANCH.tradingname = ACCSTORE.Description

        ' This first save comes before any warehouse exists for the branch; setMapping on the next
        ' line reads branchno only after it, so the mapping carries whatever number the save left
        ' on the record.
        ddx.Save(DDBRANCH)
        ' Keyed on the store code; the same code is used again below for the warehouse mapping
        ' under a different type argument, so each store code is recorded against one branch and
        ' one warehouse.
        setMapping(Of C_Branches)(ACCSTORE.Code, DDBRANCH.branchno)


        'create warehouse as well
        Dim DDWH As New Stock.Stock_Warehouse
        ' Init is called with the context on the new warehouse; for the first record this object
        ' is discarded right after, because the next step replaces it.
        DDWH.Init(ddx)

        If (storecount = 1) Then
            ' Reads the default branch from the context again, after it was saved above; the first
            ' store's warehouse is the one the default branch already carries, not a new one.
            DDWH = ddx.DefaultBranch.Warehouse
        End If

        ' Only the description names the warehouse, unlike branch_name, which also carries the
        ' code; two stores with the same description give warehouses with the same name.
        DDWH.name = ACCSTORE.Description
        ddx.Save(DDWH)
        ' Same store code as the branch mapping, but typed as Stock_Warehouse, so the two lookups
        ' stay apart.
        setMapping(Of Stock.Stock_Warehouse)(ACCSTORE.Code, DDWH.warehouseno)


        ' The link is made only after the warehouse has been saved and its number read, and the
        ' second ddx.Save is the only save of the branch that carries warehouseno; for the first
        ' record this is the default branch's own warehouse number.
        DDBRANCH.warehouseno = DDWH.warehouseno
        ddx.Save(DDBRANCH)
    End Sub

    ''' <summary>
    ''' Handles one ACCPRMGL record. Besides the period fields it reads CompanyName to rename the
    ''' default branch, then builds this year's and last year's period tables from PeriodStart1_1
    ''' (and, for last year's period 1 only, PeriodEnd1_1) and stores both with setObject. Every
    ''' delivered ACCPRMGL record repeats the whole method.
    ''' </summary>
    Private Sub ImportGLParameters(ddx As MelreDorContext, bits As String())
        Dim ACCPRMGL As New ACCPRMGL
        FillStruct(bits, ACCPRMGL)

        'set the name of the branch.
        Dim companyname As String = ACCPRMGL.CompanyName
        ' The default branch is renamed here whatever the store records held. Run calls Deliver
        ' for ACCSTORE before ACCPRMGL, and when this runs after Import has handled the first
        ' store it replaces the description Import wrote into registeredname and tradingname,
        ' while branch_name keeps the code-and-description form.
        Dim DDBRANCH As C_Branches = ddx.DefaultBranch
        DDBRANCH.registeredname = companyname
        DDBRANCH.tradingname = companyname
        ddx.Save(DDBRANCH)


        ' Two separate tables that start empty; nothing copies entries between them, and the loops
        ' below fill numbers 1 to 13 in each.
        Dim ThisYear As New AccountingPeriods
        Dim LastYear As New AccountingPeriods

        ' Only the first period's start anchors the year. The other PeriodStart fields are not
        ' read, so periods 2 to 13 come from month arithmetic, not from the stored dates.
        Dim pe1 As DateTime = ACCPRMGL.PeriodStart1_1



        ' Thirteen periods, each built from pe1 moved forward i - 1 months. With pe1 on 15 March
        ' 2023, i = 1 works from March 2023 and i = 13 from pe1.AddMonths(12) = 15 March 2024, so
        ' period 13 falls in the same calendar month as period 1, one year on.
        For i As Integer = 1 To 13
            ' AddMonths clamps the day to the length of the target month, so a pe1 of 31 January
            ' moved one month gives 28 or 29 February and stays inside February rather than
            ' spilling into March. The start is then DateFirstDayOfMonth of that date.
            Dim start As DateTime = DateFirstDayOfMonth(pe1.AddMonths(i - 1))
            ' The end is derived from the start, never from a PeriodEnd field, so this year's
            ' period 1 ignores PeriodEnd1_1, and its start is DateFirstDayOfMonth of pe1 rather
            ' than pe1 itself.
            Dim [end] As DateTime = DateLastDayOfMonth(start)
            ' SetPeriodRange replaces any earlier entry with the same number, so each i writes
            ' exactly one slot.
            ThisYear.SetPeriodRange(i, start, [end])
        Next

        ' AddYears(-1) on 29 February gives 28 February of the year before; the month stays the
        ' same, and the month is all that the loop below uses for periods 2 to 13.
        Dim pe1last As DateTime = pe1.AddYears(-1)

        ' Fills the same 13 slots as this year, one year earlier, with period 1 handled apart.
        For i As Integer = 1 To 13
            ' Last year's period 1 is the only period taken straight from stored dates:
            ' PeriodStart1_1 and PeriodEnd1_1 each moved back one year, without snapping to month
            ' bounds. With PeriodStart1_1 at 15 March 2023 and PeriodEnd1_1 at 14 April 2023, it
            ' becomes 15 March 2022 to 14 April 2022.
            If i = 1 Then
                Dim start As DateTime = ACCPRMGL.PeriodStart1_1.AddYears(-1)
                Dim [end] As DateTime = ACCPRMGL.PeriodEnd1_1.AddYears(-1)
                LastYear.SetPeriodRange(i, start, [end])
            Else
                ' Periods 2 to 13 repeat this year's month arithmetic from pe1last, so last year's
                ' period i lies in the same calendar month as this year's period i, one year
                ' earlier. Whether period 2 begins right after period 1 depends on the stored
                ' PeriodEnd1_1.
                Dim start As DateTime = DateFirstDayOfMonth(pe1last.AddMonths(i - 1))
                Dim [end] As DateTime = DateLastDayOfMonth(start)
                LastYear.SetPeriodRange(i, start, [end])
            End If

        Next

        ' Stored under the literal keys "thisyear" and "lastyear"; code that reads the tables back
        ' must use the same strings and the AccountingPeriods type.
        setObject(Of AccountingPeriods)("thisyear", ThisYear)
        setObject(Of AccountingPeriods)("lastyear", LastYear)
    End Sub

    ''' <summary>
    ''' Calls Deliver for the ACCSTORE records to Import first, then for the ACCPRMGL records to
    ''' ImportGLParameters. The shared counter lets each store record's call to Import know whether
    ''' it is the first record seen in this run.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)

        ' Starts at 1 because Import treats storecount = 1 as the record that takes over the
        ' default branch. The lambda captures this local variable itself, not a copy of its value,
        ' so each increment carries over to the next delivered record.
        Dim count As Integer = 1
        Deliver("ACCSTORE", Sub(ByRef bits() As String)
                                Import(ddx, bits, count)
                                ' Incremented after Import returns, also when Import exits early
                                ' for an already mapped code, so only the first delivered record
                                ' ever sees 1. If Import throws, the increment for that record
                                ' does not happen.
                                count += 1
                            End Sub, True, True)

        ' Needs no counter: every record delivered here renames the default branch and rebuilds
        ' both period tables.
        Deliver("ACCPRMGL", Sub(ByRef bits() As String) ImportGLParameters(ddx, bits), True, True)

    End Sub

    ''' <summary>
    ''' Import reads only Code and Description; the other fields are filled by FillStruct but not
    ''' used in this file. Being Private, it is built only inside this class.
    ''' </summary>
    Private NotInheritable Class ACCSTORE
        ''' <summary>
        ''' Used as the key for the hasLocalID check and for both the branch and the warehouse
        ''' mappings, and forms the first part of branch_name.
        ''' </summary>
        Public Code As String
        Public Description As String
        ''' <summary>
        ''' Not read, so a blocked store is imported like any other.
        ''' </summary>
        Public Blocked As Boolean
        Public DefaultStkGroup As String
        Public PostalAddress1 As String
        Public PostalAddress2 As String
        Public PostalAddress3 As String
        Public PostalAddress4 As String
        Public PostalAddress5 As String
        Public PhysicalAddress1 As String
        Public PhysicalAddress2 As String
        Public PhysicalAddress3 As String
        Public PhysicalAddress4 As String
        Public PhysicalAddress5 As String
        Public Contact As String
        Public Telephone As String
        Public Fax As String
        Public Cellphone As String
        Public Email As String
    End Class

    ''' <summary>
    ''' Fields of the general-ledger parameter record, filled by FillStruct from the delivered
    ''' bits. ImportGLParameters reads only PeriodStart1_1 and PeriodEnd1_1 from it.
    ''' </summary>
    Public NotInheritable Class ACCPRMGL
        Public ID As String
        Public UKSetllemen As String
        Public LastProfitLossAmt As Decimal
        Public SalesAcc As String
        Public PurchAcc As String
        Public UseTax As Integer
        Public NumberPeriods1 As Integer
        Public NumberPeriods2 As Integer
        Public PeriodAccessed1 As String
        Public PeriodAccessed2 As String
        ''' <summary>
        ''' The only start date ImportGLParameters reads; it anchors all 13 periods of this year
        ''' and, shifted one year back, those of last year.
        ''' </summary>
        Public PeriodStart1_1 As DateTime
        Public PeriodStart1_2 As DateTime
        Public PeriodStart2_1 As DateTime
        Public PeriodStart2_2 As DateTime
        Public PeriodStart3_1 As DateTime
        Public PeriodStart3_2 As DateTime
        Public PeriodStart4_1 As DateTime
        Public PeriodStart4_2 As DateTime
        Public PeriodStart5_1 As DateTime
        Public PeriodStart5_2 As DateTime
        Public PeriodStart6_1 As DateTime
        Public PeriodStart6_2 As DateTime
        Public PeriodStart7_1 As DateTime
        Public PeriodStart7_2 As DateTime
        Public PeriodStart8_1 As DateTime
        Public PeriodStart8_2 As DateTime
        Public PeriodStart9_1 As DateTime
        Public PeriodStart9_2 As DateTime
        Public PeriodStart10_1 As DateTime
        Public PeriodStart10_2 As DateTime
        Public PeriodStart11_1 As DateTime
        Public PeriodStart11_2 As DateTime
        Public PeriodStart12_1 As DateTime
        Public PeriodStart12_2 As DateTime
        Public PeriodStart13_1 As DateTime
        Public PeriodStart13_2 As DateTime
        ''' <summary>
        ''' Read only for last year's period 1, shifted back one year; this year's period 1 takes
        ''' its end from DateLastDayOfMonth instead.
        ''' </summary>
        Public PeriodEnd1_1 As DateTime
        Public PeriodEnd1_2 As DateTime
        Public PeriodEnd2_1 As DateTime
        Public PeriodEnd2_2 As DateTime
        Public PeriodEnd3_1 As DateTime
        Public PeriodEnd3_2 As DateTime
        Public PeriodEnd4_1 As DateTime
        Public PeriodEnd4_2 As DateTime
        Public PeriodEnd5_1 As DateTime
        Public PeriodEnd5_2 As DateTime
        Public PeriodEnd6_1 As DateTime
        Public PeriodEnd6_2 As DateTime
        Public PeriodEnd7_1 As DateTime
        Public PeriodEnd7_2 As DateTime
        Public PeriodEnd8_1 As DateTime
        Public PeriodEnd8_2 As DateTime
        Public PeriodEnd9_1 As DateTime
        Public PeriodEnd9_2 As DateTime
        Public PeriodEnd10_1 As DateTime
        Public PeriodEnd10_2 As DateTime
        Public PeriodEnd11_1 As DateTime
        Public PeriodEnd11_2 As DateTime
        Public PeriodEnd12_1 As DateTime
        Public PeriodEnd12_2 As DateTime
        Public PeriodEnd13_1 As DateTime
        Public PeriodEnd13_2 As DateTime
        Public PeriodDesc1_1 As String
        Public PeriodDesc1_2 As String
        Public PeriodDesc2_1 As String
        Public PeriodDesc2_2 As String
        Public PeriodDesc3_1 As String
        Public PeriodDesc3_2 As String
        Public PeriodDesc4_1 As String
        Public PeriodDesc4_2 As String
        Public PeriodDesc5_1 As String
        Public PeriodDesc5_2 As String
        Public PeriodDesc6_1 As String
        Public PeriodDesc6_2 As String
        Public PeriodDesc7_1 As String
        Public PeriodDesc7_2 As String
        Public PeriodDesc8_1 As String
        Public PeriodDesc8_2 As String
        Public PeriodDesc9_1 As String
        Public PeriodDesc9_2 As String
        Public PeriodDesc10_1 As String
        Public PeriodDesc10_2 As String
        Public PeriodDesc11_1 As String
        Public PeriodDesc11_2 As String
        Public PeriodDesc12_1 As String
        Public PeriodDesc12_2 As String
        Public PeriodDesc13_1 As String
        Public PeriodDesc13_2 As String
        ''' <summary>
        ''' Not read by ImportGLParameters; the period tables built there hold no marker for a
        ''' current period.
        ''' </summary>
        Public CurrentPeriod As Integer
        Public Per13Processing As Byte
        Public TransferAcc As String
        Public CBFirstEntryType1 As Integer
        Public CBFirstEntryType2 As Integer
        Public CBFirstEntryType3 As Integer
        Public CBFirstEntryType4 As Integer
        Public CBFirstEntryType5 As Integer
        Public CBFirstEntryType6 As Integer
        Public CBFirstEntryType7 As Integer
        Public CBFirstEntryType8 As Integer
        Public CBFirstEntryType9 As Integer
        Public CBFirstEntryType10 As Integer
        Public CBFirstEntryType11 As Integer
        Public CBFirstEntryType12 As Integer
        Public CBFirstEntryType13 As Integer
        Public CBFirstEntryType14 As Integer
        Public CBFirstEntryType15 As Integer
        Public CBFirstEntryType16 As Integer
        Public CBFirstEntryType17 As Integer
        Public CBFirstEntryType18 As Integer
        Public CBFirstEntryType19 As Integer
        Public CBFirstEntryType20 As Integer
        Public CBFirstEntryType21 As Integer
        Public CBFirstEntryType22 As Integer
        Public CBFirstEntryType23 As Integer
        Public CBFirstEntryType24 As Integer
        Public CBFirstEntryType25 As Integer
        Public CBFirstEntryType26 As Integer
        Public CBFirstEntryType27 As Integer
        Public CBFirstEntryType28 As Integer
        Public CBFirstEntryType29 As Integer
        Public CBFirstEntryType30 As Integer
        Public CBAccount1 As String
        Public CBAccount2 As String
        Public CBAccount3 As String
        Public CBAccount4 As String
        Public CBAccount5 As String
        Public CBAccount6 As String
        Public CBAccount7 As String
        Public CBAccount8 As String
        Public CBAccount9 As String
        Public CBAccount10 As String
        Public CBAccount11 As String
        Public CBAccount12 As String
        Public CBAccount13 As String
        Public CBAccount14 As String
        Public CBAccount15 As String
        Public CBAccount16 As String
        Public CBAccount17 As String
        Public CBAccount18 As String
        Public CBAccount19 As String
        Public CBAccount20 As String
        Public CBAccount21 As String
        Public CBAccount22 As String
        Public CBAccount23 As String
        Public CBAccount24 As String
        Public CBAccount25 As String
        Public CBAccount26 As String
        Public CBAccount27 As String
        Public CBAccount28 As String
        Public CBAccount29 As String
        Public CBAccount30 As String
        Public CBCurrencyCode1 As Integer
        Public CBCurrencyCode2 As Integer
        Public CBCurrencyCode3 As Integer
        Public CBCurrencyCode4 As Integer
        Public CBCurrencyCode5 As Integer
        Public CBCurrencyCode6 As Integer
        Public CBCurrencyCode7 As Integer
        Public CBCurrencyCode8 As Integer
        Public CBCurrencyCode9 As Integer
        Public CBCurrencyCode10 As Integer
        Public CBCurrencyCode11 As Integer
        Public CBCurrencyCode12 As Integer
        Public CBCurrencyCode13 As Integer
        Public CBCurrencyCode14 As Integer
        Public CBCurrencyCode15 As Integer
        Public CBCurrencyCode16 As Integer
        Public CBCurrencyCode17 As Integer
        Public CBCurrencyCode18 As Integer
        Public CBCurrencyCode19 As Integer
        Public CBCurrencyCode20 As Integer
        Public CBCurrencyCode21 As Integer
        Public CBCurrencyCode22 As Integer
        Public CBCurrencyCode23 As Integer
        Public CBCurrencyCode24 As Integer
        Public CBCurrencyCode25 As Integer
        Public CBCurrencyCode26 As Integer
        Public CBCurrencyCode27 As Integer
        Public CBCurrencyCode28 As Integer
        Public CBCurrencyCode29 As Integer
        Public CBCurrencyCode30 As Integer
        Public CBStatBal1 As Decimal
        Public CBStatBal2 As Decimal
        Public CBStatBal3 As Decimal
        Public CBStatBal4 As Decimal
        Public CBStatBal5 As Decimal
        Public CBStatBal6 As Decimal
        Public CBStatBal7 As Decimal
        Public CBStatBal8 As Decimal
        Public CBStatBal9 As Decimal
        Public CBStatBal10 As Decimal
        Public CBStatBal11 As Decimal
        Public CBStatBal12 As Decimal
        Public CBStatBal13 As Decimal
        Public CBStatBal14 As Decimal
        Public CBStatBal15 As Decimal
        Public CBStatBal16 As Decimal
        Public CBStatBal17 As Decimal
        Public CBStatBal18 As Decimal
        Public CBStatBal19 As Decimal
        Public CBStatBal20 As Decimal
        Public CBStatBal21 As Decimal
        Public CBStatBal22 As Decimal
        Public CBStatBal23 As Decimal
        Public CBStatBal24 As Decimal
        Public CBStatBal25 As Decimal
        Public CBStatBal26 As Decimal
        Public CBStatBal27 As Decimal
        Public CBStatBal28 As Decimal
        Public CBStatBal29 As Decimal
        Public CBStatBal30 As Decimal
        Public EntryTypeDesc1 As String
        Public EntryTypeDesc2 As String
        Public EntryTypeDesc3 As String
        Public EntryTypeDesc4 As String
        Public EntryTypeDesc5 As String
        Public EntryTypeDesc6 As String
        Public EntryTypeDesc7 As String
        Public EntryTypeDesc8 As String
        Public EntryTypeDesc9 As String
        Public EntryTypeDesc10 As String
        Public EntryTypeDesc11 As String
        Public EntryTypeDesc12 As String
        Public EntryTypeDesc13 As String
        Public EntryTypeDesc14 As String
        Public EntryTypeDesc15 As String
        Public EntryTypeDesc16 As String
        Public EntryTypeDesc17 As String
        Public EntryTypeDesc18 As String
        Public EntryTypeDesc19 As String
        Public EntryTypeDesc20 As String
        Public EntryTypeDesc21 As String
        Public EntryTypeDesc22 As String
        Public EntryTypeDesc23 As String
        Public EntryTypeDesc24 As String
        Public EntryTypeDesc25 As String
        Public EntryTypeDesc26 As String
        Public EntryTypeDesc27 As String
        Public EntryTypeDesc28 As String
        Public EntryTypeDesc29 As String
        Public EntryTypeDesc30 As String
        Public EntryTypeDesc31 As String
        Public EntryTypeDesc32 As String
        Public EntryTypeDesc33 As String
        Public EntryTypeDesc34 As String
        Public EntryTypeDesc35 As String
        Public EntryTypeDesc36 As String
        Public EntryTypeDesc37 As String
        Public EntryTypeDesc38 As String
        Public EntryTypeDesc39 As String
        Public EntryTypeDesc40 As String
        Public EntryTypeDesc41 As String
        Public EntryTypeDesc42 As String
        Public EntryTypeDesc43 As String
        Public EntryTypeDesc44 As String
        Public EntryTypeDesc45 As String
        Public EntryTypeDesc46 As String
        Public EntryTypeDesc47 As String
        Public EntryTypeDesc48 As String
        Public EntryTypeDesc49 As String
        Public EntryTypeDesc50 As String
        Public EntryTypeDesc51 As String
        Public EntryTypeDesc52 As String
        Public EntryTypeDesc53 As String
        Public EntryTypeDesc54 As String
        Public EntryTypeDesc55 As String
        Public EntryTypeDesc56 As String
        Public EntryTypeDesc57 As String
        Public EntryTypeDesc58 As String
        Public EntryTypeDesc59 As String
        Public EntryTypeDesc60 As String
        Public EntryTypeDesc61 As String
        Public EntryTypeDesc62 As String
        Public EntryTypeDesc63 As String
        Public EntryTypeDesc64 As String
        Public EntryTypeDesc65 As String
        Public EntryTypeDesc66 As String
        Public EntryTypeDesc67 As String
        Public EntryTypeDesc68 As String
        Public EntryTypeDesc69 As String
        Public EntryTypeDesc70 As String
        Public EntryTypeDesc71 As String
        Public EntryTypeDesc72 As String
        Public EntryTypeDesc73 As String
        Public EntryTypeDesc74 As String
        Public EntryTypeDesc75 As String
        Public EntryTypeDesc76 As String
        Public EntryTypeDesc77 As String
        Public EntryTypeDesc78 As String
        Public EntryTypeDesc79 As String
        Public EntryTypeDesc80 As String
        Public EntryTypeDesc81 As String
        Public EntryTypeDesc82 As String
        Public EntryTypeDesc83 As String
        Public EntryTypeDesc84 As String
        Public EntryTypeDesc85 As String
        Public EntryTypeDesc86 As String
        Public EntryTypeDesc87 As String
        Public EntryTypeDesc88 As String
        Public EntryTypeDesc89 As String
        Public EntryTypeDesc90 As String
        Public EntryTypeDrCr1 As String
        Public EntryTypeDrCr2 As String
        Public EntryTypeDrCr3 As String
        Public EntryTypeDrCr4 As String
        Public EntryTypeDrCr5 As String
        Public EntryTypeDrCr6 As String
        Public EntryTypeDrCr7 As String
        Public EntryTypeDrCr8 As String
        Public EntryTypeDrCr9 As String
        Public EntryTypeDrCr10 As String
        Public EntryTypeDrCr11 As String
        Public EntryTypeDrCr12 As String
        Public EntryTypeDrCr13 As String
        Public EntryTypeDrCr14 As String
        Public EntryTypeDrCr15 As String
        Public EntryTypeDrCr16 As String
        Public EntryTypeDrCr17 As String
        Public EntryTypeDrCr18 As String
        Public EntryTypeDrCr19 As String
        Public EntryTypeDrCr20 As String
        Public EntryTypeDrCr21 As String
        Public EntryTypeDrCr22 As String
        Public EntryTypeDrCr23 As String
        Public EntryTypeDrCr24 As String
        Public EntryTypeDrCr25 As String
        Public EntryTypeDrCr26 As String
        Public EntryTypeDrCr27 As String
        Public EntryTypeDrCr28 As String
        Public EntryTypeDrCr29 As String
        Public EntryTypeDrCr30 As String
        Public EntryTypeDrCr31 As String
        Public EntryTypeDrCr32 As String
        Public EntryTypeDrCr33 As String
        Public EntryTypeDrCr34 As String
        Public EntryTypeDrCr35 As String
        Public EntryTypeDrCr36 As String
        Public EntryTypeDrCr37 As String
        Public EntryTypeDrCr38 As String
        Public EntryTypeDrCr39 As String
        Public EntryTypeDrCr40 As String
        Public EntryTypeDrCr41 As String
        Public EntryTypeDrCr42 As String
        Public EntryTypeDrCr43 As String
        Public EntryTypeDrCr44 As String
        Public EntryTypeDrCr45 As String
        Public EntryTypeDrCr46 As String
        Public EntryTypeDrCr47 As String
        Public EntryTypeDrCr48 As String
        Public EntryTypeDrCr49 As String
        Public EntryTypeDrCr50 As String
        Public EntryTypeDrCr51 As String
        Public EntryTypeDrCr52 As String
        Public EntryTypeDrCr53 As String
        Public EntryTypeDrCr54 As String
        Public EntryTypeDrCr55 As String
        Public EntryTypeDrCr56 As String
        Public EntryTypeDrCr57 As String
        Public EntryTypeDrCr58 As String
        Public EntryTypeDrCr59 As String
        Public EntryTypeDrCr60 As String
        Public EntryTypeDrCr61 As String
        Public EntryTypeDrCr62 As String
        Public EntryTypeDrCr63 As String
        Public EntryTypeDrCr64 As String
        Public EntryTypeDrCr65 As String
        Public EntryTypeDrCr66 As String
        Public EntryTypeDrCr67 As String
        Public EntryTypeDrCr68 As String
        Public EntryTypeDrCr69 As String
        Public EntryTypeDrCr70 As String
        Public EntryTypeDrCr71 As String
        Public EntryTypeDrCr72 As String
        Public EntryTypeDrCr73 As String
        Public EntryTypeDrCr74 As String
        Public EntryTypeDrCr75 As String
        Public EntryTypeDrCr76 As String
        Public EntryTypeDrCr77 As String
        Public EntryTypeDrCr78 As String
        Public EntryTypeDrCr79 As String
        Public EntryTypeDrCr80 As String
        Public EntryTypeDrCr81 As String
        Public EntryTypeDrCr82 As String
        Public EntryTypeDrCr83 As String
        Public EntryTypeDrCr84 As String
        Public EntryTypeDrCr85 As String
        Public EntryTypeDrCr86 As String
        Public EntryTypeDrCr87 As String
        Public EntryTypeDrCr88 As String
        Public EntryTypeDrCr89 As String
        Public EntryTypeDrCr90 As String
        Public GenerateDetails1 As Boolean
        Public GenerateDetails2 As Boolean
        Public GenerateDetails3 As Boolean
        Public GenerateDetails4 As Boolean
        Public GenerateDetails5 As Boolean
        Public GenerateDetails6 As Boolean
        Public GenerateDetails7 As Boolean
        Public GenerateDetails8 As Boolean
        Public GenerateDetails9 As Boolean
        Public GenerateDetails10 As Boolean
        Public GenerateDetails11 As Boolean
        Public GenerateDetails12 As Boolean
        Public GenerateDetails13 As Boolean
        Public GenerateDetails14 As Boolean
        Public GenerateDetails15 As Boolean
        Public GenerateDetails16 As Boolean
        Public GenerateDetails17 As Boolean
        Public GenerateDetails18 As Boolean
        Public GenerateDetails19 As Boolean
        Public GenerateDetails20 As Boolean
        Public GenerateDetails21 As Boolean
        Public GenerateDetails22 As Boolean
        Public GenerateDetails23 As Boolean
        Public GenerateDetails24 As Boolean
        Public GenerateDetails25 As Boolean
        Public GenerateDetails26 As Boolean
        Public GenerateDetails27 As Boolean
        Public GenerateDetails28 As Boolean
        Public GenerateDetails29 As Boolean
        Public GenerateDetails30 As Boolean
        Public GenerateDetails31 As Boolean
        Public GenerateDetails32 As Boolean
        Public GenerateDetails33 As Boolean
        Public GenerateDetails34 As Boolean
        Public GenerateDetails35 As Boolean
        Public GenerateDetails36 As Boolean
        Public GenerateDetails37 As Boolean
        Public GenerateDetails38 As Boolean
        Public GenerateDetails39 As Boolean
        Public GenerateDetails40 As Boolean
        Public GenerateDetails41 As Boolean
        Public GenerateDetails42 As Boolean
        Public GenerateDetails43 As Boolean
        Public GenerateDetails44 As Boolean
        Public GenerateDetails45 As Boolean
        Public GenerateDetails46 As Boolean
        Public GenerateDetails47 As Boolean
        Public GenerateDetails48 As Boolean
        Public GenerateDetails49 As Boolean
        Public GenerateDetails50 As Boolean
        Public GenerateDetails51 As Boolean
        Public GenerateDetails52 As Boolean
        Public GenerateDetails53 As Boolean
        Public GenerateDetails54 As Boolean
        Public GenerateDetails55 As Boolean
        Public GenerateDetails56 As Boolean
        Public GenerateDetails57 As Boolean
        Public GenerateDetails58 As Boolean
        Public GenerateDetails59 As Boolean
        Public GenerateDetails60 As Boolean
        Public GenerateDetails61 As Boolean
        Public GenerateDetails62 As Boolean
        Public GenerateDetails63 As Boolean
        Public GenerateDetails64 As Boolean
        Public GenerateDetails65 As Boolean
        Public GenerateDetails66 As Boolean
        Public GenerateDetails67 As Boolean
        Public GenerateDetails68 As Boolean
        Public GenerateDetails69 As Boolean
        Public GenerateDetails70 As Boolean
        Public GenerateDetails71 As Boolean
        Public GenerateDetails72 As Boolean
        Public GenerateDetails73 As Boolean
        Public GenerateDetails74 As Boolean
        Public GenerateDetails75 As Boolean
        Public GenerateDetails76 As Boolean
        Public GenerateDetails77 As Boolean
        Public GenerateDetails78 As Boolean
        Public GenerateDetails79 As Boolean
        Public GenerateDetails80 As Boolean
        Public GenerateDetails81 As Boolean
        Public GenerateDetails82 As Boolean
        Public GenerateDetails83 As Boolean
        Public GenerateDetails84 As Boolean
        Public GenerateDetails85 As Boolean
        Public GenerateDetails86 As Boolean
        Public GenerateDetails87 As Boolean
        Public GenerateDetails88 As Boolean
        Public GenerateDetails89 As Boolean
        Public GenerateDetails90 As Boolean
        Public DefaultGDC1 As Byte
        Public DefaultGDC2 As Byte
        Public DefaultGDC3 As Byte
        Public DefaultGDC4 As Byte
        Public DefaultGDC5 As Byte
        Public DefaultGDC6 As Byte
        Public DefaultGDC7 As Byte
        Public DefaultGDC8 As Byte
        Public DefaultGDC9 As Byte
        Public DefaultGDC10 As Byte
        Public DefaultGDC11 As Byte
        Public DefaultGDC12 As Byte
        Public DefaultGDC13 As Byte
        Public DefaultGDC14 As Byte
        Public DefaultGDC15 As Byte
        Public DefaultGDC16 As Byte
        Public DefaultGDC17 As Byte
        Public DefaultGDC18 As Byte
        Public DefaultGDC19 As Byte
        Public DefaultGDC20 As Byte
        Public DefaultGDC21 As Byte
        Public DefaultGDC22 As Byte
        Public DefaultGDC23 As Byte
        Public DefaultGDC24 As Byte
        Public DefaultGDC25 As Byte
        Public DefaultGDC26 As Byte
        Public DefaultGDC27 As Byte
        Public DefaultGDC28 As Byte
        Public DefaultGDC29 As Byte
        Public DefaultGDC30 As Byte
        Public DefaultGDC31 As Byte
        Public DefaultGDC32 As Byte
        Public DefaultGDC33 As Byte
        Public DefaultGDC34 As Byte
        Public DefaultGDC35 As Byte
        Public DefaultGDC36 As Byte
        Public DefaultGDC37 As Byte
        Public DefaultGDC38 As Byte
        Public DefaultGDC39 As Byte
        Public DefaultGDC40 As Byte
        Public DefaultGDC41 As Byte
        Public DefaultGDC42 As Byte
        Public DefaultGDC43 As Byte
        Public DefaultGDC44 As Byte
        Public DefaultGDC45 As Byte
        Public DefaultGDC46 As Byte
        Public DefaultGDC47 As Byte
        Public DefaultGDC48 As Byte
        Public DefaultGDC49 As Byte
        Public DefaultGDC50 As Byte
        Public DefaultGDC51 As Byte
        Public DefaultGDC52 As Byte
        Public DefaultGDC53 As Byte
        Public DefaultGDC54 As Byte
        Public DefaultGDC55 As Byte
        Public DefaultGDC56 As Byte
        Public DefaultGDC57 As Byte
        Public DefaultGDC58 As Byte
        Public DefaultGDC59 As Byte
        Public DefaultGDC60 As Byte
        Public DefaultGDC61 As Byte
        Public DefaultGDC62 As Byte
        Public DefaultGDC63 As Byte
        Public DefaultGDC64 As Byte
        Public DefaultGDC65 As Byte
        Public DefaultGDC66 As Byte
        Public DefaultGDC67 As Byte
        Public DefaultGDC68 As Byte
        Public DefaultGDC69 As Byte
        Public DefaultGDC70 As Byte
        Public DefaultGDC71 As Byte
        Public DefaultGDC72 As Byte
        Public DefaultGDC73 As Byte
        Public DefaultGDC74 As Byte
        Public DefaultGDC75 As Byte
        Public DefaultGDC76 As Byte
        Public DefaultGDC77 As Byte
        Public DefaultGDC78 As Byte
        Public DefaultGDC79 As Byte
        Public DefaultGDC80 As Byte
        Public DefaultGDC81 As Byte
        Public DefaultGDC82 As Byte
        Public DefaultGDC83 As Byte
        Public DefaultGDC84 As Byte
        Public DefaultGDC85 As Byte
        Public DefaultGDC86 As Byte
        Public DefaultGDC87 As Byte
        Public DefaultGDC88 As Byte
        Public DefaultGDC89 As Byte
        Public DefaultGDC90 As Byte
        Public PeriodorDate1 As Boolean
        Public PeriodorDate2 As Boolean
        Public PeriodorDate3 As Boolean
        Public PeriodorDate4 As Boolean
        Public PeriodorDate5 As Boolean
        Public PeriodorDate6 As Boolean
        Public PeriodorDate7 As Boolean
        Public PeriodorDate8 As Boolean
        Public PeriodorDate9 As Boolean
        Public PeriodorDate10 As Boolean
        Public PeriodorDate11 As Boolean
        Public PeriodorDate12 As Boolean
        Public PeriodorDate13 As Boolean
        Public PeriodorDate14 As Boolean
        Public PeriodorDate15 As Boolean
        Public PeriodorDate16 As Boolean
        Public PeriodorDate17 As Boolean
        Public PeriodorDate18 As Boolean
        Public PeriodorDate19 As Boolean
        Public PeriodorDate20 As Boolean
        Public PeriodorDate21 As Boolean
        Public PeriodorDate22 As Boolean
        Public PeriodorDate23 As Boolean
        Public PeriodorDate24 As Boolean
        Public PeriodorDate25 As Boolean
        Public PeriodorDate26 As Boolean
        Public PeriodorDate27 As Boolean
        Public PeriodorDate28 As Boolean
        Public PeriodorDate29 As Boolean
        Public PeriodorDate30 As Boolean
        Public PeriodorDate31 As Boolean
        Public PeriodorDate32 As Boolean
        Public PeriodorDate33 As Boolean
        Public PeriodorDate34 As Boolean
        Public PeriodorDate35 As Boolean
        Public PeriodorDate36 As Boolean
        Public PeriodorDate37 As Boolean
        Public PeriodorDate38 As Boolean
        Public PeriodorDate39 As Boolean
        Public PeriodorDate40 As Boolean
        Public PeriodorDate41 As Boolean
        Public PeriodorDate42 As Boolean
        Public PeriodorDate43 As Boolean
        Public PeriodorDate44 As Boolean
        Public PeriodorDate45 As Boolean
        Public PeriodorDate46 As Boolean
        Public PeriodorDate47 As Boolean
        Public PeriodorDate48 As Boolean
        Public PeriodorDate49 As Boolean
        Public PeriodorDate50 As Boolean
        Public PeriodorDate51 As Boolean
        Public PeriodorDate52 As Boolean
        Public PeriodorDate53 As Boolean
        Public PeriodorDate54 As Boolean
        Public PeriodorDate55 As Boolean
        Public PeriodorDate56 As Boolean
        Public PeriodorDate57 As Boolean
        Public PeriodorDate58 As Boolean
        Public PeriodorDate59 As Boolean
        Public PeriodorDate60 As Boolean
        Public PeriodorDate61 As Boolean
        Public PeriodorDate62 As Boolean
        Public PeriodorDate63 As Boolean
        Public PeriodorDate64 As Boolean
        Public PeriodorDate65 As Boolean
        Public PeriodorDate66 As Boolean
        Public PeriodorDate67 As Boolean
        Public PeriodorDate68 As Boolean
        Public PeriodorDate69 As Boolean
        Public PeriodorDate70 As Boolean
        Public PeriodorDate71 As Boolean
        Public PeriodorDate72 As Boolean
        Public PeriodorDate73 As Boolean
        Public PeriodorDate74 As Boolean
        Public PeriodorDate75 As Boolean
        Public PeriodorDate76 As Boolean
        Public PeriodorDate77 As Boolean
        Public PeriodorDate78 As Boolean
        Public PeriodorDate79 As Boolean
        Public PeriodorDate80 As Boolean
        Public PeriodorDate81 As Boolean
        Public PeriodorDate82 As Boolean
        Public PeriodorDate83 As Boolean
        Public PeriodorDate84 As Boolean
        Public PeriodorDate85 As Boolean
        Public PeriodorDate86 As Boolean
        Public PeriodorDate87 As Boolean
        Public PeriodorDate88 As Boolean
        Public PeriodorDate89 As Boolean
        Public PeriodorDate90 As Boolean
        ''' <summary>
        ''' ImportGLParameters copies this into the default branch's registeredname and tradingname,
        ''' replacing any earlier values there.
        ''' </summary>
        Public CompanyName As String
        Public CompanyAddress1 As String
        Public CompanyAddress2 As String
        Public CompanyAddress3 As String
        Public CompanyAddress4 As String
        Public CompanyAddress5 As String
        Public CompanyInfo1 As String
        Public CompanyInfo2 As String
        Public CompanyInfo3 As String
        Public CompanyInfo4 As String
        Public CompanyInfo5 As String
        Public HomeCurrencyFormat As String
        Public NextChequeNo As String
        Public MultiEntryType As Integer
        Public RunMultiCurrency As Boolean
        Public EUMember As Boolean
        Public DealInEMU As Boolean
        Public HomeIsEuro As Boolean
        Public TakeOnPeriod As Integer
        Public AccountNumber As String
        Public TrialDate As String
    End Class

End Class

''' <summary>
''' Accounting periods keyed by period number. ImportGLParameters fills numbers 1 to 13. Nothing checks
''' that periods are contiguous, ordered or non-overlapping.
''' </summary>
Public Class AccountingPeriods

    ''' <summary>
    ''' Holds one AccountingPeriod per period number. SetPeriodRange is the only writer and
    ''' GetPeriod the only reader, so a stored period can't be removed, and the stored numbers can't
    ''' be listed.
    ''' </summary>
    Private data As New Dictionary(Of Integer, AccountingPeriod)

    ''' <summary>
    ''' Builds a new AccountingPeriod on every call, so an object obtained earlier from GetPeriod
    ''' keeps its old dates when its number is set again. Begin and End are stored as given, with no
    ''' check that Begin comes first, and any Integer is accepted as a number, including 0 or a
    ''' negative.
    ''' </summary>
    Public Sub SetPeriodRange(periodno As Integer, Begin As DateTime, [End] As DateTime)
        Dim P As New AccountingPeriod
        P.Begin = Begin
        P.End = [End]
        ' Indexer assignment adds a missing key or replaces the existing entry, so calling twice
        ' with the same number keeps the second range instead of throwing as Dictionary.Add would.
        data(periodno) = P
    End Sub

    ''' <summary>
    ''' Throws for a period number that was never set rather than returning Nothing. With
    ''' ImportGLParameters's data, any number outside 1 to 13 throws.
    ''' </summary>
    Public Function GetPeriod(periodno As Integer) As AccountingPeriod
        ' Checks first so that a missing number raises this message naming the period, instead of
        ' the dictionary's own KeyNotFoundException.
        If Not data.ContainsKey(periodno) Then
            Throw New Exception(String.Format("No Data For Period {0} Found", periodno))
        End If

        ' Returns the stored object itself, so setting Begin or End on the result changes the
        ' period held in this table.
        Return data(periodno)
    End Function

    ''' <summary>
    ''' One period's start and end as given to SetPeriodRange. ImportGLParameters sets End to the value of
    ''' DateLastDayOfMonth, except for last year's period 1, which uses the stored PeriodEnd1_1
    ''' shifted back one year.
    ''' </summary>
    Public Class AccountingPeriod
        ''' <summary>
        ''' Public and settable; because GetPeriod hands out the stored instance, writes here change
        ''' the table's own data.
        ''' </summary>
        Public Property Begin As DateTime
        ''' <summary>
        ''' Brackets are needed in the declaration because End is a reserved word in Visual Basic;
        ''' member access such as P.End works without them.
        ''' </summary>
        Public Property [End] As DateTime
    End Class

End Class
