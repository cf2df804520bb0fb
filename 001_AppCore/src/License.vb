' Holds one product license: its edition, company and computer counts, expiry and validity flags,
' and the module switches derived from the edition. ForLicenseKey turns a key string into a
' License by starting from a fresh trial. DecodeLicenseKey then picks a decoder by the key's
' leading digit, Modules is rebuilt from the decoded edition, and CheckExpiry runs. Going the
' other way, a V2 or V3 key generator is chosen by company count. The class also makes short
' codes, day codes and client IDs with encode and decode over a 32-symbol alphabet, and it detects
' retail builds by marker files on disk.
Imports System.ComponentModel
Imports System.Numerics

''' <summary>
''' New Style License
''' V2 firebird license
''' May 2014
''' </summary>
Public Class License
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Lowercases the property name before raising, so listeners must compare against lowercase
    ''' names; a call with no argument reports "notset".
    ''' </summary>
    Protected Sub PropertyHasChanged(Optional propName As String = "NotSet")
        propName = propName.ToLowerInvariant
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Raises PropertyChanged with an empty name, which data binding treats as a change to every
    ''' property.
    ''' </summary>
    Public Sub Changed()
        Me.PropertyHasChanged("")
    End Sub

#Region "Properties"


    ''' <summary>
    ''' Values 0 to 10 are explicit; ProgramEditionsOrderedDictionary lists editions in this numeric
    ''' order.
    ''' </summary>
    Public Enum ProgramEdition
        Trial = 0 ' Trial Expiry 1 Month
        Express = 1
        Enterprise = 2

        Wellfare = 3 '  No limitations

        Pro = 4 '        Specific Modules

        Starter = 5

        EnterprisePlus = 6

        POS = 7
        InvalidLicense = 8 'Special status used to indicate an invalid license

        Ultimate = 9

        [ReadOnly] = 10

    End Enum

    ''' <summary>
    ''' Maps an edition to its display text; Wellfare shows as Social Development, and an integer
    ''' outside the enum, such as 11 cast to ProgramEdition, falls to Unknown.
    ''' </summary>
    Public Shared Function _programvariant_description(ByVal v As ProgramEdition) As String
        Select Case v
            Case ProgramEdition.Enterprise
                Return "Enterprise"
            Case ProgramEdition.Express
                Return "Express"
            Case ProgramEdition.Pro
                Return "Pro"
            Case ProgramEdition.Trial
                Return "Trial"
            Case ProgramEdition.Wellfare
                Return "Social Development"
            Case ProgramEdition.Starter
                Return "Starter"
            Case ProgramEdition.EnterprisePlus
                Return "Enterprise Plus"
            Case ProgramEdition.POS
                Return "POS"
            Case ProgramEdition.InvalidLicense
                Return "Invalid License"
            Case ProgramEdition.Ultimate
                Return "Ultimate"
            Case ProgramEdition.ReadOnly
                Return "Read Only"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Keys are the enum values themselves, in ascending order because Enum.GetValues returns
    ''' values sorted, so Trial (0) comes first and ReadOnly (10) last.
    ''' </summary>
    Public Shared Function ProgramEditionsOrderedDictionary() As System.Collections.Specialized.OrderedDictionary
        Dim od As New System.Collections.Specialized.OrderedDictionary
        For Each v As ProgramEdition In [Enum].GetValues(GetType(ProgramEdition))
            od.Add(v, _programvariant_description(v))
        Next
        Return od
    End Function

    ''' <summary>
    ''' One Boolean switch per feature. The reflection helpers below walk every public property, so
    ''' each property added here must stay a Boolean or DisableAll and EnableAll will fail at run
    ''' time.
    ''' </summary>
    Public Class ProgramModules
        Public Property ProgramUpdates As Boolean
        Public Property AutoRenew As Boolean
        Public Property Dashboard As Boolean
        Public Property Invoice As Boolean
        Public Property CreditNote As Boolean
        Public Property RecurringInvoice As Boolean
        Public Property GiftCards As Boolean
        Public Property GL As Boolean
        Public Property EFTExport As Boolean
        Public Property TaxReport As Boolean
        Public Property Budget As Boolean
        Public Property Customer As Boolean
        Public Property CRM As Boolean
        Public Property CustomerLoyalty As Boolean
        Public Property CustomerEquipment As Boolean
        Public Property Supplier As Boolean
        Public Property Stock As Boolean
        Public Property StockBillOfMaterial As Boolean
        Public Property StockWarehouse As Boolean
        Public Property StockSerialNumbers As Boolean
        Public Property StockPurchaseOrder As Boolean
        Public Property StockLotTracking As Boolean
        Public Property StockLabels As Boolean
        Public Property Workshop As Boolean
        Public Property Quote As Boolean
        Public Property SalesOrder As Boolean
        Public Property Project As Boolean
        Public Property Prestashop As Boolean
        Public Property brisaVex As Boolean
        Public Property Employee As Boolean
        Public Property Payslip As Boolean
        Public Property MultipleBranches As Boolean
        Public Property Calendar As Boolean
        Public Property BankImport As Boolean
        Public Property NordeNorExport As Boolean
        Public Property ZenriRenExport As Boolean
        Public Property DunlopZoneRewards As Boolean
        Public Property BlueLabelTelecom As Boolean
        Public Property MultiCurrency As Boolean
        Public Property Shopify As Boolean
        Public Property TimeClocking As Boolean
        Public Property WooCommerce As Boolean
        Public Property AmethystFuelPumps As Boolean
        Public Property Freshdesk As Boolean
        Public Property LightspeedRetail As Boolean
        Public Property TransactionJunction As Boolean
        Public Property PointS As Boolean
        Public Property MasterFuel As Boolean
        Public Property AndroidAppLocal As Boolean

        ''' <summary>
        ''' Clears every switch so that PopulateFromEdition builds each edition's set from a blank
        ''' state.
        ''' </summary>
        Private Sub DisableAll()
            For Each p As Reflection.PropertyInfo In GetType(ProgramModules).GetProperties()
                p.SetValue(Me, False, Nothing)
            Next
        End Sub
        Public Sub EnableAll()
            For Each p As Reflection.PropertyInfo In GetType(ProgramModules).GetProperties()
                p.SetValue(Me, True, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Resets all switches, then works in two passes: the first decides updates and auto-renew,
        ''' the second adds edition-specific modules. Calling it on an existing object discards any
        ''' switches set earlier, including those loaded by FromDictionary.
        ''' </summary>
        Public Sub PopulateFromEdition(ByVal ed As ProgramEdition)
            Me.DisableAll()

            'modules for all commercial versions
            Select Case ed
                ' Express and Starter are the only editions without program updates or auto-renew;
                ' every other value, InvalidLicense and Wellfare included, gets both.
                Case ProgramEdition.Express, ProgramEdition.Starter
                    Me.ProgramUpdates = False
                    Me.AutoRenew = False
                Case Else
                    Me.ProgramUpdates = True
                    Me.AutoRenew = True
            End Select
            ' Employee is on for every edition before the edition-specific pass adds the rest.
            Me.Employee = True


            'basic editions
            Select Case ed
                ' An invalid license keeps invoicing only, alongside the three switches set above.
                Case ProgramEdition.InvalidLicense
                    Me.Invoice = True
                ' Trial shares the full Enterprise set. Flags such as StockLotTracking, BankImport
                ' and MultiCurrency are not in this list and are turned on only by EnableAll.
                Case ProgramEdition.Trial, ProgramEdition.Enterprise, ProgramEdition.EnterprisePlus
                    Me.Dashboard = True
                    Me.Invoice = True
                    Me.CreditNote = True
                    Me.RecurringInvoice = True
                    Me.GiftCards = True
                    Me.GL = True
                    Me.EFTExport = True
                    Me.TaxReport = True
                    Me.Budget = True
                    Me.Customer = True
                    Me.CRM = True
                    Me.CustomerLoyalty = True
                    Me.CustomerEquipment = True
                    Me.Supplier = True
                    Me.Stock = True
                    Me.StockBillOfMaterial = True
                    Me.StockWarehouse = True
                    Me.StockSerialNumbers = True
                    Me.StockPurchaseOrder = True
                    Me.StockLabels = True
                    Me.Workshop = True
                    Me.Quote = True
                    Me.SalesOrder = True
                    Me.Project = True
                    Me.Prestashop = True
                    Me.brisaVex = True
                    Me.Employee = True
                    Me.Payslip = True
                    Me.MultipleBranches = True
                    Me.Calendar = True
                    Me.Shopify = True
                    Me.WooCommerce = True
                ' Pro is a subset of the Enterprise list, lacking for example RecurringInvoice,
                ' Budget, Payslip and MultipleBranches.
                Case ProgramEdition.Pro
                    Me.Dashboard = True
                    Me.Invoice = True
                    Me.CreditNote = True
                    Me.GL = True
                    Me.TaxReport = True
                    Me.Customer = True
                    Me.CRM = True
                    Me.Supplier = True
                    Me.Stock = True
                    Me.StockBillOfMaterial = True
                    Me.StockPurchaseOrder = True
                    Me.StockSerialNumbers = True
                    Me.StockLabels = True
                    Me.Workshop = True
                    Me.Quote = True
                    Me.SalesOrder = True
                    Me.Employee = True
                Case ProgramEdition.POS
                    Me.Dashboard = True
                    Me.Invoice = True
                    Me.CreditNote = True
                    Me.GL = True
                    Me.TaxReport = True
                    Me.Customer = True
                    Me.Supplier = True
                    Me.Stock = True
                    Me.Quote = True
                    Me.Employee = True
                Case ProgramEdition.Express, ProgramEdition.Starter
                    Me.Invoice = True
                    Me.CreditNote = True
                    Me.Stock = True
                    Me.Employee = True
                ' Wellfare adds nothing in this pass, so it ends with only ProgramUpdates,
                ' AutoRenew and Employee.
                Case ProgramEdition.Wellfare
                ' Ultimate and ReadOnly switch on every module, including those no other edition
                ' receives.
                Case ProgramEdition.Ultimate
                    Me.EnableAll()
                Case ProgramEdition.ReadOnly
                    Me.EnableAll()
            End Select


        End Sub


        ''' <summary>
        ''' Serialises the switches keyed by exact property name, e.g. Invoice → True, GL → False;
        ''' FromDictionary reads this form back.
        ''' </summary>
        Public Function ToDictionary() As Dictionary(Of String, Boolean)
            Dim dict As New Dictionary(Of String, Boolean)
            For Each p As Reflection.PropertyInfo In GetType(ProgramModules).GetProperties()
                Dim n As String = p.Name
                Dim v As Boolean = p.GetValue(Me, Nothing)
                dict(n) = v
            Next
            Return dict
        End Function

        ''' <summary>
        ''' Applies only keys that match a property name exactly or in all-lowercase form.
        ''' Properties with no matching key keep their current value, and unknown keys are ignored.
        ''' When both forms are present, the exact-case key wins.
        ''' </summary>
        Public Sub FromDictionary(d As Dictionary(Of String, Boolean))
            For Each p As Reflection.PropertyInfo In GetType(ProgramModules).GetProperties()
                If d.ContainsKey(p.Name) Then
                    p.SetValue(Me, d(p.Name), Nothing)
                ElseIf d.ContainsKey(p.Name.ToLower) Then
                    p.SetValue(Me, d(p.Name.ToLower), Nothing)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Compares every switch pairwise and stops at the first difference; ChangedFrom relies on
        ''' it.
        ''' </summary>
        Public Function SameAs(other As ProgramModules) As Boolean
            For Each p As Reflection.PropertyInfo In GetType(ProgramModules).GetProperties()
                Dim v1 = p.GetValue(Me, Nothing)
                Dim v2 = p.GetValue(other, Nothing)
                If Not v1.Equals(v2) Then
                    Return False
                End If
            Next
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Filled from Edition by PopulateFromEdition in the constructor's Trial call, and again in
    ''' ForLicenseKey.
    ''' </summary>
    Public Property Modules As ProgramModules 'new enterprise
    ''' <summary>
    ''' Nothing here is Date.MinValue, but the constructor replaces it through Trial.
    ''' </summary>
    Public Property ExpiryDate As Date = Nothing 'new enterprise
    Public Property ComputerCount As Integer = 0 'new enterprise
    Public Property CompanyCount As Integer = 0
    Public Property Edition As ProgramEdition = ProgramEdition.Trial
    Public Property license_code As String
    Public Property license_date As Date
    ''' <summary>
    ''' CheckExpiry treats a Today earlier than this as a clock set back, and DaysTillExpiry counts
    ''' from it rather than from Today.
    ''' </summary>
    Public Property license_datelast As Date = Today
    Public Property valid_from As Date
    ''' <summary>
    ''' Starts False, but the constructor's Trial call sets it True, so a new License is valid until
    ''' decoding says otherwise.
    ''' </summary>
    Public Property isValid As Boolean = False
    Public Property isNotValidReason As String = ""
    Public Property Expired As Boolean = True
    Public Property ExpiredReason As String = ""
    ''' <summary>
    ''' Compared with 150 in CheckExpiry; above that, a trial is converted to the expired-trial
    ''' Express license.
    ''' </summary>
    Public Property MaxAuditNo As Long = 0
    Public ReadOnly Property TrialAuditNoLeft As Long
        Get
            ' Remaining trial allowance out of 150, floored at zero: a MaxAuditNo of 40 gives 110,
            ' and 200 gives 0.
            Return Math.Max(150 - MaxAuditNo, 0)
        End Get
    End Property
    Public Property TempSI_LicenseNo As Integer = 0

    ''' <summary>
    ''' Order matters here: license_date must be set before Trial computes expiry from it, and
    ''' Modules must exist before Trial fills it. The Enterprise assignment is overwritten by Trial,
    ''' so every new License starts as a Trial.
    ''' </summary>
    Public Sub New()
        Me.Edition = ProgramEdition.Enterprise
        Me.license_date = Today
        Me.license_datelast = Today
        Me.Modules = New ProgramModules
        Trial()
    End Sub

#Region "Expiry Calcs"
    ''' <summary>
    ''' Day, full month name in the current culture, and four-digit year.
    ''' </summary>
    Public ReadOnly Property ExpiryDateStr As String
        Get
            Return Me.ExpiryDate.ToString("dd MMMM yyyy")
        End Get
    End Property

    ''' <summary>
    ''' Same text as ExpiryDateStr.
    ''' </summary>
    Public ReadOnly Property Expiry As String
        Get
            Return ExpiryDate.ToString("dd MMMM yyyy")
        End Get
    End Property

    ''' <summary>
    ''' Subtracts the given date from ExpiryDate and converts the fractional TotalDays to Integer
    ''' using round-half-to-even. So 1.5 days gives 2, 2.5 gives 2, and a past expiry gives a
    ''' negative count.
    ''' </summary>
    Public Function DaysTillExpiryAtDate(ByVal datum As Date) As Integer
        Dim ts As TimeSpan = Me.ExpiryDate - datum
        Return ts.TotalDays
    End Function

    ''' <summary>
    ''' Measured from license_datelast, not from the current clock.
    ''' </summary>
    Public ReadOnly Property DaysTillExpiry As Integer
        Get
            Return DaysTillExpiryAtDate(Me.license_datelast)
        End Get
    End Property

#End Region

#Region "Crap for the GUI"

    Public ReadOnly Property ProgramVariantString As String
        Get
            Return _programvariant_description(Me.Edition)
        End Get
    End Property

    Public ReadOnly Property IsTrialLicense As Boolean
        Get
            Return Me.Edition = ProgramEdition.Trial
        End Get
    End Property

#End Region

#Region "License Setters - Use these to decode a licensekey or requestkey"


    ''' <summary>
    ''' Used by ForLicenseKey after a failed decode. Because isValid is already False here, the
    ''' CheckExpiry call leaves Expired True with isNotValidReason as the reason, and modules shrink
    ''' to the InvalidLicense set.
    ''' </summary>
    Private Sub InvalidLicense()
        Me.Edition = ProgramEdition.InvalidLicense
        Me.CompanyCount = 1
        Me.ComputerCount = 1
        Me.ExpiryDate = Today.AddDays(-7)
        Me.CheckExpiry()
        Me.Modules.PopulateFromEdition(Me.Edition)
    End Sub

    ''' <summary>
    ''' Trial length depends on the day of license_date. From day 15 on it adds 30 days, so the 20th
    ''' of a 31-day month ends on the 19th of the next. Earlier days add one calendar month, so the
    ''' 10th ends on the 10th. CheckExpiry then only tests MaxAuditNo, since the edition is Trial.
    ''' </summary>
    Private Sub Trial()
        Me.Edition = ProgramEdition.Trial ' trial
        Me.CompanyCount = 1
        Me.ComputerCount = 1
        Me.isValid = True
        Dim t As Date = Me.license_date
        If t.Day >= 15 Then
            t = t.AddDays(30)
        Else
            t = t.AddMonths(1)
        End If
        Me.ExpiryDate = t
        CheckExpiry()
        Me.license_code = "TRIAL"
        Me.Modules.PopulateFromEdition(Me.Edition)
    End Sub

    ''' <summary>
    ''' Reached from CheckExpiry when a trial exceeds 150 audit numbers: the license becomes a valid
    ''' Express one, expiring a year from today, with Express modules.
    ''' </summary>
    Private Sub ExpiredTrial()
        Me.Edition = ProgramEdition.Express
        Me.CompanyCount = 1
        Me.ComputerCount = 1
        Me.isValid = True
        Me.ExpiryDate = Today.AddYears(1)
        Me.license_code = "EXPRESS-TRIAL"
        Me.Modules.PopulateFromEdition(Me.Edition)
    End Sub

#End Region

#Region "Random Short Code"
    ''' <summary>
    ''' Hashes a random six-digit number with Utils.MD5string and reads the first 12 hex characters
    ''' as a 48-bit Long. It then encodes that value in the 32-symbol alphabet and keeps six
    ''' characters, shown as two dash-separated groups of three. A new Random is created on each
    ''' call.
    ''' </summary>
    Public Function RandomShortCode() As String
        Dim decnum As Long
        Dim rnd = New Random
        Dim s As String
        s = Utils.MD5string(rnd.Next(100000, 999999))
        s = s.Substring(0, 12)
        decnum = Long.Parse(s, Globalization.NumberStyles.HexNumber)
        s = encode(decnum)
        s = s.Substring(0, 6)
        s = string3groups(s)
        Return s
    End Function
#End Region


#Region "License Key creater - Version 2"

    Private numLetter As String = "23456789ABCDEFGHJKLMNPQRSTUVWXYZ"

    ''' <summary>
    ''' Repeated division by 32 emits the least significant digit first, hence the reverse at the
    ''' end. For 33: 33 = 1*32 + 1 gives '3', then 1 gives '3', so the result is "33". Zero or
    ''' negative input yields an empty string.
    ''' </summary>
    Public Function encode(ByVal num As BigInteger) As String
        Dim number As BigInteger = num
        Dim remainder As BigInteger = 0
        Dim encoded As String = ""

        While number > 0
            number = BigInteger.DivRem(number, numLetter.Count, remainder)
            encoded &= numLetter.Chars(CInt(remainder))
        End While

        encoded = StrReverse(encoded)
        Return encoded
    End Function

    ''' <summary>
    ''' Inverse of encode: each character multiplies the running value by 32 and adds its index, so
    ''' "33" gives 1*32 + 1 = 33. Input is upper-cased first, so lowercase text decodes the same
    ''' way.
    ''' </summary>
    Public Function decode(ByVal input As String) As BigInteger
        input = input.ToUpper
        Dim decoded As BigInteger = 0
        Dim s As String
        For Each s In input
            decoded = decoded * numLetter.Count + numLetter.IndexOf(s)
        Next
        Return decoded
    End Function
    'Convert a string to a static human readable number of length leng (max 18)
    Private Function string2number(s As String, Optional leng As Integer = 4) As Long
        ' Hashes the string and reads 12 hex characters as a Long of at most 15 decimal digits,
        ' then keeps its leading leng digits: 123456789012 with leng 4 gives 1234.
        Dim ss As String
        ss = Utils.MD5string(s)
        ss = ss.Substring(0, 12)
        Dim decnum As Long
        decnum = Long.Parse(ss, Globalization.NumberStyles.HexNumber)
        ss = decnum.ToString
        ss = ss.Substring(0, Math.Min(leng, ss.Length))
        decnum = CLng(ss)
        Return decnum
    End Function
    Private Function calc_checkdigit(ByVal s As String) As String
        Return Verhoeff.generateVerhoeff(s)
    End Function
    'ABC-DEF put a dash after every 3 characters
    Public Function string3groups(s As String) As String
        ' A dash is appended whenever the count of non-dash characters reaches a multiple of
        ' three, and a trailing dash is dropped afterwards: "ABCDEFG" becomes "ABC-DEF-G".
        Dim ss As New System.Text.StringBuilder
        Dim dashcount As Integer = 0
        For Each chr As Char In s
            ss.Append(chr)
            If (ss.Length - dashcount) Mod 3 = 0 Then
                ss.Append("-")
                dashcount += 1
            End If
        Next
        If ss(ss.Length - 1) = "-" Then
            ss.Remove(ss.Length - 1, 1)
        End If
        Return ss.ToString
    End Function
#End Region

#Region "License Key to String"
    ''' <summary>
    ''' Delegates to LicenseV1 with the given request code, passing this object as the source of the
    ''' key's contents.
    ''' </summary>
    Public Function GenerateV1LicenseKey(requestCode As String) As String
        Dim l As New LicenseV1
        Return l.GenerateLicenseKey(requestCode, Me)
    End Function

    Public Function GenerateV2LicenseKey(CurrentLicenseCounter As Integer) As String
        Dim l As New LicenseV2
        l.LicenseCounter = CurrentLicenseCounter
        Return l.GenLicenseKey(Me)
    End Function

    Public Function GenerateV3LicenseKey(CurrentLicenseCounter As Integer) As String
        Dim l As New LicenseV3
        l.LicenseCounter = CurrentLicenseCounter
        Return l.GenLicenseKey(Me)
    End Function
    ''' <summary>
    ''' Picks the key format by company count: 99 companies gives a V2 key, and 100 or more gives a
    ''' V3 key.
    ''' </summary>
    Public Function GenerateLicenseKeyVersionAuto(CurrentLicenseCounter As Integer) As String

        If Me.CompanyCount >= 100 Then
            Return GenerateV3LicenseKey(CurrentLicenseCounter)
        Else
            Return GenerateV2LicenseKey(CurrentLicenseCounter)
        End If

    End Function
#End Region

#Region "License File String"


    ''' <summary>
    ''' Stores the new key in license_code before building the file text, so the file carries that
    ''' key; this changes the object as a side effect.
    ''' </summary>
    Public Function GenerateLicenseFileStringVersionAuto(CurrentLicenseCounter As Integer) As String
        Me.license_code = Me.GenerateLicenseKeyVersionAuto(CurrentLicenseCounter)
        Return LicenseFileV1.LicenseFileString(Me)
    End Function


    ''' <summary>
    ''' Round-trips through a V2 key with counter 1 and the V1 request code. It returns a new
    ''' License with edition-default modules and expiry re-checked; this object is not replaced.
    ''' </summary>
    Public Function Regenerate() As License
        Dim kk As String = Me.GenerateV2LicenseKey(1)
        Dim newlic As License = ForLicenseKey(kk, LicenseV1.RequestCode)
        Return newlic
    End Function

#End Region

#Region "Check License Expired"
    ''' <summary>
    ''' Clears the flags, then stops at the first failing check in a fixed order: trial handling,
    ''' validity, a license date in the future, a clock set back, then expiry. A trial never leaves
    ''' here marked Expired; exceeding 150 audit numbers turns it into an expired-trial Express
    ''' license instead.
    ''' </summary>
    Public Sub CheckExpiry()
        Me.Expired = False
        Me.ExpiredReason = ""

        'trial
        If Me.IsTrialLicense Then
            If Me.MaxAuditNo > 150 Then
                Me.ExpiredTrial()
            End If
            Exit Sub
        End If

        If Not Me.isValid Then
            Me.Expired = True
            Me.ExpiredReason = Me.isNotValidReason
            Exit Sub
        End If

        If Today < Me.license_date Then
            Me.Expired = True
            Me.ExpiredReason = "Computer date before date license entered"
            Exit Sub
        End If

        If Today < Me.license_datelast Then
            Me.Expired = True
            Me.ExpiredReason = "Computer date has been set back"
            Exit Sub
        End If

        ' Expiry is tested against Utils.DateLastDayOfMonth of ExpiryDate rather than against
        ' ExpiryDate itself.
        Dim d As Date = Me.ExpiryDate
        d = Utils.DateLastDayOfMonth(d)
        If Today > d Then
            Me.Expired = True
            Me.ExpiredReason = "License has expired"
            Exit Sub
        End If

    End Sub

#End Region


#Region "License V2 String ==> License Object"


    Public Shared Function ForLicenseFile(licensefile As String) As License
        Return LicenseFileV1.FromLicenseFileString(licensefile)
    End Function

    ''' <summary>
    ''' Builds from a fresh License, which is a valid Trial until decoding changes it. Modules are
    ''' rebuilt from the decoded edition, replacing whatever the decoder set, and an invalid result
    ''' is replaced by the InvalidLicense settings.
    ''' </summary>
    Public Shared Function ForLicenseKey(ByVal licensekey As String, Optional ByVal requestCode As String = Nothing) As License
        ' An empty or missing request code falls back to LicenseV1.RequestCode.
        If String.IsNullOrEmpty(requestCode) Then
            requestCode = LicenseV1.RequestCode
        End If
        Dim u As New License
        u.DecodeLicenseKey(licensekey, requestCode)
        u.Modules.PopulateFromEdition(u.Edition)
        If Not u.isValid Then u.InvalidLicense()
        Return u
    End Function

    ''' <summary>
    ''' Dispatches on the first character: 1, 2 and 3 select the matching decoder, and anything else
    ''' marks the key invalid. This method itself sets isValid False only for an empty key, a
    ''' non-digit first character or an unknown version; other outcomes are left to the decoders.
    ''' </summary>
    Public Sub DecodeLicenseKey(ByVal licensekey As String, requestCode As String)
        Dim v As Integer
        If String.IsNullOrEmpty(licensekey) Then
            Me.isValid = False
            Me.isNotValidReason = "Licensekey Empty"
            Exit Sub
        End If
        Dim vv = licensekey.Substring(0, 1)
        If Not Integer.TryParse(vv, v) Then
            'not a number
            Me.isValid = False
            Me.isNotValidReason = "First characters not number"
            Exit Sub
        End If
        If v = 1 Then
            Dim iinner As New LicenseV1
            iinner.DecodeLicenseKey(licensekey, requestCode, Me)
        ElseIf v = 2 Then
            Dim inner As New LicenseV2
            inner.DecodeLicenseString(licensekey, Me)
        ElseIf v = 3 Then
            Dim inner As New LicenseV3
            inner.DecodeLicenseString(licensekey, Me)
        Else
            Me.isValid = False
            Me.isNotValidReason = "License Version Unknown"
        End If
        ' license_code is stored even for unknown versions, and CheckExpiry then recomputes
        ' Expired from whatever the decoder set.
        Me.license_code = licensekey

        Me.CheckExpiry()

    End Sub

#End Region


#Region "DayPass"
    ''' <summary>
    ''' Splits s by reference: returns the first len characters and leaves the remainder in s, so
    ''' repeated calls read consecutive fields.
    ''' </summary>
    Private Function strchop(ByRef s As String, ByVal len As Integer) As String
        Dim ss As String
        ss = s.Substring(0, len)
        s = s.Substring(len)
        Return ss
    End Function

    ''' <summary>
    ''' Today's date is the only input: its string form is hashed, 12 hex characters become a Long,
    ''' and that value is encoded and cut to four characters, so every call on one day gets the same
    ''' code.
    ''' </summary>
    Public Function DayPass() As String
        Dim s As String
        Dim decnum As Long
        'Get the Date value
        s = Utils.date2string(Today)
        'Convert the string to a md5 string
        s = Utils.MD5string(s)
        'get the first part of the string
        s = s.Substring(0, 12)
        'convert the string to a decimal value
        decnum = Long.Parse(s, Globalization.NumberStyles.HexNumber)
        'encode the value with the letter set
        s = encode(decnum)
        'get the first 4 characters
        s = s.Substring(0, 4)
        Return s
    End Function


#End Region

    ''' <summary>
    ''' A client ID is the version digit 2, then the customer number in the 32-symbol alphabet, then
    ''' one check character from Verhoeff.generateVerhoeff. Customer 33 becomes "2", "33" and the
    ''' check character.
    ''' </summary>
    Public Function ClientIDV2FromClientNo(ByVal custno As Integer) As String
        Dim s As String = ""
        s &= "2"
        s &= encode(custno)
        s &= Verhoeff.generateVerhoeff(custno)
        Return s
    End Function

    ''' <summary>
    ''' Strips the version prefix and the check character and decodes the middle; neither is
    ''' verified here, as VerifyClientIDV2 performs those checks.
    ''' </summary>
    Public Function ClientNoFromClientIDV2(ByVal clientID As String) As Integer
        clientID = clientID.Substring(1)
        clientID = clientID.Substring(0, clientID.Length - 1)
        Return decode(clientID)
    End Function

    Public Class VerifyClientIDV2Result
        Public Property Valid As Boolean
        Public Property Reason As String
    End Class

    ''' <summary>
    ''' Valid stays False unless the prefix is 2 and the last character equals the check character
    ''' recomputed from the decoded middle; Reason names the first failing test, or OK.
    ''' </summary>
    Public Function VerifyClientIDV2(ByVal clientID As String) As VerifyClientIDV2Result
        Dim result As New VerifyClientIDV2Result
        result.Valid = False

        Dim v As String
        Dim valinner As String
        Dim vali As Integer
        Dim vchecksum As String

        If String.IsNullOrEmpty(clientID) Then
            result.Reason = "Empty"
            Return result
        End If
        v = clientID.Substring(0, 1) 'version - not checksummed
        If Not v = "2" Then
            result.Reason = "Unknown Version Prefix"
            Return result
        End If
        vchecksum = clientID.Substring(clientID.Length - 1, 1)
        valinner = clientID.Substring(1, clientID.Length - 2)
        vali = decode(valinner)
        If Not vchecksum = Verhoeff.generateVerhoeff(vali) Then
            result.Reason = "Checksum Failed"
            Return result
        End If
        result.Valid = True
        result.Reason = "OK"
        Return result
    End Function

    'this license has changed from otherlic
    Public Function ChangedFrom(ByVal otherlic As License) As Boolean
        ' Compares only company count, computer count, edition and module switches; differences in
        ' dates, key or validity do not count as a change.
        If Me.CompanyCount <> otherlic.CompanyCount Then Return True
        If Me.ComputerCount <> otherlic.ComputerCount Then Return True
        If Not Me.Edition = otherlic.Edition Then Return True
        If Not Me.Modules.SameAs(otherlic.Modules) Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Folder under the machine-wide application data directory where the retail marker files are
    ''' looked for.
    ''' </summary>
    Private Shared ReadOnly Property BackendAppPath() As String
        Get
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "sibackend")
        End Get
    End Property

#Region "Retail Versions using .lic files"
    ''' <summary>
    ''' Only the presence of the file matters; its contents are not read.
    ''' </summary>
    Public Shared Function IsRetailVersionStarter() As Boolean
        Return IO.File.Exists(IO.Path.Combine(BackendAppPath, "starter.lic"))
    End Function
    Public Shared Function IsRetailVersionExpress() As Boolean
        Return IO.File.Exists(IO.Path.Combine(BackendAppPath, "express.lic"))
    End Function
    ''' <summary>
    ''' Or evaluates both file checks; the result is true if either marker exists.
    ''' </summary>
    Public Shared Function IsRetailVersion() As Boolean
        Return IsRetailVersionStarter() Or IsRetailVersionExpress()
    End Function
#End Region

#End Region

End Class
