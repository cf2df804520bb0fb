' Reads and writes batch files of fixed-width 180-column text records: an installation header, a
' user header, transaction records, contra records, a user trailer and an installation trailer.
' ParseFile splits the text into lines and reads the first two columns of each through a reused
' RecordPreamble to choose which record class parses the line into an ACBFile. Generate writes the
' records back in that fixed order, each followed by CR LF. After Transactions or ContraEntries
' are edited, UpdateHeadersTrailers must run before Generate, because it renumbers records and
' derives the header and trailer dates, counts, totals and hash. Each record class only maps its
' properties to column ranges through FixedWidth attributes and leaves the column reading and
' writing to FixedWidthLineBase.
Imports System.Text
Imports AppCore.Helpers

Namespace GL
Public Class gl_eft_batch_format_acb

    ''' <summary>
    ''' Returns a new ACBFile whose six records hold only their constructor defaults and whose two
    ''' lists are empty, so it gives the same result as New ACBFile.
    ''' </summary>
    Public Shared Function Create() As ACBFile

        Dim rval As New ACBFile

        Return rval

    End Function

    Public Shared Function ParseFile(fn As String) As ACBFile

        Dim buf = IO.File.ReadAllText(fn)

        ' vbCrLf is listed before the single characters so that a CR LF pair is consumed as one
        ' separator and does not also leave an empty piece between the CR and the LF.
        Dim lines = buf.Split({vbCrLf, vbCr, vbLf}, StringSplitOptions.None)
        ' One preamble object is reused for every line, and only its RecordIdentifier, taken from
        ' columns 1-2, is read to choose a branch below.
        Dim recordPreamble As New RecordPreamble
        Dim standardTransaction As StandardTransactionRecord
        Dim contra As ContraRecord

        Dim rval As New ACBFile

        For Each lin In lines

            ' Blank pieces are skipped, including the empty one after the final CR LF that
            ' Generate always writes, so a generated file parses without error.
            If String.IsNullOrWhiteSpace(lin) Then
                Continue For
            End If

            'capture record type
            recordPreamble.Parse(lin)

            ' A line whose identifier matches none of the six values falls through every branch
            ' and is dropped. A header or trailer line is parsed into the single object already
            ' held by rval, so a second line of the same kind goes into that same object.
            If recordPreamble.RecordIdentifier = RecordPreamble.Ident_InstallationHeaderRecord Then
                rval.InstallationHeader.Parse(lin)
            End If

            If recordPreamble.RecordIdentifier = RecordPreamble.Ident_UserHeaderRecord Then
                rval.UserHeader.Parse(lin)
            End If

            If recordPreamble.RecordIdentifier = RecordPreamble.Ident_CollectionTransactionRecord Then
                ' Each transaction or contra line gets its own record object and is appended, so
                ' the lists keep the order of the file.
                standardTransaction = New StandardTransactionRecord
                standardTransaction.Parse(lin)
                rval.Transactions.Add(standardTransaction)
            End If

            If recordPreamble.RecordIdentifier = RecordPreamble.Ident_CollectionContraRecord Then
                contra = New ContraRecord
                contra.Parse(lin)
                rval.ContraEntries.Add(contra)
            End If

            If recordPreamble.RecordIdentifier = RecordPreamble.Ident_UserTrailerRecord Then
                rval.UserTrailer.Parse(lin)
            End If

            If recordPreamble.RecordIdentifier = RecordPreamble.Ident_InstallationTrailerRecord Then
                rval.InstallationTrailer.Parse(lin)
            End If

        Next

        'simple estimates
        rval.PACS_User_Code = rval.UserHeader.UserCode
        ' The file-level settings are copied from the parsed user header so that a later
        ' UpdateHeadersTrailers writes the same values back.
        rval.ServiceType = rval.UserHeader.TypeofService

        ' The nominated branch, account and name are taken from the first contra only. With no
        ' contra lines they keep their defaults of 0, 0 and Nothing, and UpdateHeadersTrailers has
        ' no contra record to copy them into.
        If rval.ContraEntries.Count > 0 Then
            Dim x = rval.ContraEntries(0)
            rval.NominatedBranchCode = x.UserBranch
            rval.NominatedAccountNumber = x.UserNominatedAccountNumber
            rval.NominatedAccountName = x.NominatedUserAccountName
        End If


        Return rval

    End Function

    ''' <summary>
    ''' These values go into the one-column TypeofAccount field at column 47, so each must be a
    ''' single digit.
    ''' </summary>
    Public Enum AccountTypes

        CurrentCheque = 1
        Savings = 2
        Transmission = 3
        Bond = 4
        SubscriptionShare = 6

    End Enum

    ''' <summary>
    ''' Each value fits the ten-column TypeofService field at columns 41-50. They are Shared fields
    ''' rather than constants, so they can be reassigned at run time.
    ''' </summary>
    Public Class TypesOfService

        Public Shared SameDay As String = "SAMEDAY"
        Public Shared OneDay As String = "ONE DAY"
        Public Shared TwoDay As String = "TWO DAY"
        Public Shared NAEDO As String = "NAEDO"
        Public Shared RealTime As String = "REAL TIME"
        Public Shared CorpSSV As String = "CORP SSV"

    End Class

    Public Class ACBFile

        ''' <summary>
        ''' Written into the user header and into every contra record each time
        ''' UpdateHeadersTrailers runs.
        ''' </summary>
        Public Property PACS_User_Code As String

        Public Property NominatedAccountNumber As Long

        Public Property NominatedBranchCode As Integer

        Public Property NominatedAccountName As String

        ''' <summary>
        ''' Defaults to the same-day string, which matches the default set by the UserHeaderRecord
        ''' constructor.
        ''' </summary>
        Public Property ServiceType As String = TypesOfService.SameDay

        ''' <summary>
        ''' These are public fields rather than read-only ones, so a caller may swap a record
        ''' object, and Generate and UpdateHeadersTrailers then use the replacement.
        ''' </summary>
        Public InstallationHeader As New InstallationHeaderRecord
        Public UserHeader As New UserHeaderRecord
        Public Transactions As New List(Of StandardTransactionRecord)
        Public ContraEntries As New List(Of ContraRecord)
        Public UserTrailer As New UserTrailerRecord
        Public InstallationTrailer As New InstallationTrailerRecord

        ''' <summary>
        ''' Writes the records exactly as they currently stand without recalculating anything, so
        ''' headers and trailers are only consistent after UpdateHeadersTrailers has run on the same
        ''' lists.
        ''' </summary>
        Public Function Generate() As String

            Dim rval As New StringBuilder()

            rval.Append(InstallationHeader.ToString)
            rval.Append(vbCr)
            rval.Append(vbLf)

            rval.Append(UserHeader.ToString)
            rval.Append(vbCr)
            rval.Append(vbLf)

            For Each x In Transactions
                rval.Append(x.ToString)
                rval.Append(vbCr)
                rval.Append(vbLf)
            Next

            For Each x In ContraEntries
                rval.Append(x.ToString)
                rval.Append(vbCr)
                rval.Append(vbLf)
            Next

            rval.Append(UserTrailer.ToString)
            rval.Append(vbCr)
            rval.Append(vbLf)

            rval.Append(InstallationTrailer.ToString)
            rval.Append(vbCr)
            rval.Append(vbLf)

            Return rval.ToString

        End Function

        ''' <summary>
        ''' Derives every header and trailer field that depends on the records, numbers the records
        ''' in list order, and overwrites the nominated details on every contra with the file-level
        ''' properties.
        ''' </summary>
        Public Sub UpdateHeadersTrailers()

            ' Assigning Nothing gives DateTime.MinValue. With an empty Transactions list both
            ' extremes stay unchanged, so the headers and trailers receive MinValue and MaxValue
            ' as their dates.
            Dim maxDate As DateTime = Nothing
            Dim minDate As DateTime = DateTime.MaxValue

            For Each x In Me.Transactions
                ' For action dates of 5 March and 2 March, minDate becomes 2 March and maxDate
                ' becomes 5 March. The creation and purge dates below are both set to the latest
                ' action date.
                If x.ActionDate > maxDate Then maxDate = x.ActionDate
                If x.ActionDate < minDate Then minDate = x.ActionDate
            Next

            'set header and trailer codes and numbers
            InstallationHeader.CreationDate = maxDate
            InstallationHeader.PurgeDate = maxDate

            UserHeader.CreationDate = maxDate
            UserHeader.PurgeDate = maxDate
            UserHeader.FirstActionDate = minDate
            UserHeader.LastActionDate = maxDate
            UserHeader.UserCode = PACS_User_Code
            UserHeader.TypeofService = ServiceType
            UserHeader.FirstSequenceNumber = 1
            UserHeader.UserGenerationNumber = 1

            Dim debitRecordCount As Integer = 0
            Dim debitValue As Decimal = 0

            Dim creditRecordCount As Integer = 0
            Dim creditValue As Decimal = 0

            Dim hash As Long

            ' One counter runs through both loops. With 3 transactions and 1 contra, the
            ' transactions are numbered 1 to 3, the contra is numbered 4, and LastSequenceNumber
            ' becomes 4.
            Dim seqNum As Integer = 0

            For Each x In Transactions
                seqNum += 1
                x.UserSequenceNumber = seqNum

                ' Only transaction records feed the hash. When the homing account number is zero
                ' or negative, the NonStandardAccountNumber is added in its place.
                If x.HomingRecipientAccountNumber > 0 Then
                    hash += x.HomingRecipientAccountNumber
                Else
                    hash += x.NonStandardAccountNumber
                End If

                ' A record in Transactions whose identifier is not 50 still gets a sequence number
                ' and adds to the hash, but it is not counted or summed as a debit.
                If x.RecordIdentifier = RecordPreamble.Ident_CollectionTransactionRecord Then
                    debitRecordCount += 1
                    debitValue += x.Amount

                End If
            Next

            For Each x In ContraEntries
                seqNum += 1
                x.UserSequenceNumber = seqNum
                x.UserCode = PACS_User_Code
                ' The branch and account number are converted to text and parsed back to numbers,
                ' so they keep their values. Both branch columns of each contra receive the same
                ' nominated branch.
                x.UserBranch = Int32.Parse(NominatedBranchCode)
                x.UserBranchCode = x.UserBranch
                x.UserNominatedAccountNumber = Long.Parse(NominatedAccountNumber)

                x.NominatedUserAccountName = NominatedAccountName

                ' creditRecordCount counts only contras with identifier 52, while
                ' ContraRecordCount below counts every entry in ContraEntries.
                If x.RecordIdentifier = RecordPreamble.Ident_CollectionContraRecord Then
                    creditRecordCount += 1
                    creditValue += x.Amount
                End If
            Next

            'user trailer
            UserTrailer.FirstSequenceNumber = 1
            UserTrailer.LastSequenceNumber = seqNum

            UserTrailer.FirstActionDate = minDate
            UserTrailer.LastActionDate = maxDate

            UserTrailer.DebitRecordCount = debitRecordCount
            UserTrailer.TotalDebitValue = debitValue

            UserTrailer.CreditRecordCount = creditRecordCount
            UserTrailer.TotalCreditValue = creditValue
            UserTrailer.ContraRecordCount = ContraEntries.Count

            Dim hashLong As String = String.Format("{0}", hash)
            ' Keeps only the rightmost 12 digits so the hash fits the 12-column field at 73-84. For
            ' example, a sum of 1234567890123 is stored as 234567890123.
            UserTrailer.HashTotalofHomingAccountNumbers = Long.Parse(hashLong.Substring(Math.Max(0, hashLong.Length - 12)))

            'install trailer
            InstallationTrailer.TapeSerialNumber = InstallationHeader.TapeSerialNumber
            ' The trailer copies its identifying fields from the installation header, so
            ' TapeSerialNumber and InstallationIDCodeFrom must be set on the header before this
            ' runs.
            InstallationTrailer.InstallationIDCode = InstallationHeader.InstallationIDCode
            InstallationTrailer.InstallationIDCodeFrom = InstallationHeader.InstallationIDCodeFrom
            InstallationTrailer.CreationDate = InstallationHeader.CreationDate
            InstallationTrailer.PurgeDate = InstallationHeader.PurgeDate

            InstallationTrailer.InstallationGenerationNumber = 1

            '1000+ of right hand margin data forms a block count... it would appear
            '10 lines would form a block according to the standard blocklength of 1800
            InstallationTrailer.RecordCount = 2 + Transactions.Count + ContraEntries.Count + 2 'installation header + userheader and transactions and contras + usertrailer + installation trailer
            ' Integer division plus a round-up gives the block count. For 3 transactions and 1
            ' contra, RecordCount is 8, so the count is 0 and then 1. For 25 records it is 2 and
            ' then 3.
            InstallationTrailer.BlockCount = InstallationTrailer.RecordCount \ 10
            If (InstallationTrailer.RecordCount Mod 10) <> 0 Then InstallationTrailer.BlockCount += 1

            ' Counts the single user header and the single user trailer that this class always
            ' writes.
            InstallationTrailer.UserHeaderTrailerCount = 2

        End Sub

    End Class

    ''' <summary>
    ''' Used only by ParseFile to read columns 1-2 of a line. Its Shared identifier values are also
    ''' used by each record constructor and by the identifier checks in UpdateHeadersTrailers.
    ''' </summary>
    Private Class RecordPreamble

        Inherits FixedWidthLineBase
        'record type
        <FixedWidth(1, 2)>
        Public Property RecordIdentifier As Integer

        Public Shared Ident_InstallationHeaderRecord As Integer = 2
        Public Shared Ident_UserHeaderRecord As Integer = 4
        Public Shared Ident_CollectionTransactionRecord As Integer = 50
        Public Shared Ident_CollectionContraRecord As Integer = 52
        Public Shared Ident_UserTrailerRecord As Integer = 92
        Public Shared Ident_InstallationTrailerRecord As Integer = 94

    End Class

    Public Class InstallationHeaderRecord

        Inherits FixedWidthLineBase
        'record type
        <FixedWidth(1, 2)>
        Public Property RecordIdentifier As Integer
        <FixedWidth(3, 6)>
        Public Property VolumeNumber As Integer
        <FixedWidth(7, 14)>
        Public Property TapeSerialNumber As String
        <FixedWidth(15, 18)>
        Public Property InstallationIDCodeFrom As String
        <FixedWidth(19, 22)>
        Public Property InstallationIDCode As Integer
        <FixedWidth(23, 28, DateFormat:="yyMMdd")>
        Public Property CreationDate As DateTime
        <FixedWidth(29, 34, DateFormat:="yyMMdd")>
        Public Property PurgeDate As DateTime
        <FixedWidth(35, 38)>
        Public Property InstallationGenerationNumber As Integer
        <FixedWidth(39, 42)>
        Public Property BlockLength As Integer
        <FixedWidth(43, 46)>
        Public Property RecordLength As Integer
        <FixedWidth(47, 56)>
        Public Property Service As String
        <FixedWidth(57, 64)>
        Public Property Reserved1 As String
        <FixedWidth(65, 180)>
        Public Property Reserved2 As String

        ''' <summary>
        ''' TapeSerialNumber and InstallationIDCodeFrom are left unset, so they hold Nothing until a
        ''' caller or ParseFile fills them. Unlike the trailer, InstallationGenerationNumber stays 0
        ''' here.
        ''' </summary>
        Public Sub New()

            RecordIdentifier = RecordPreamble.Ident_InstallationHeaderRecord
            VolumeNumber = 1001

            InstallationIDCode = 21
            BlockLength = 1800
            RecordLength = 180
            Service = "MAGTAPE"

        End Sub

    End Class

    ''' <summary>
    ''' Shares the header's column layout through column 56. Columns 57-74 carry the block, record
    ''' and user header/trailer counts that UpdateHeadersTrailers computes.
    ''' </summary>
    Public Class InstallationTrailerRecord

        Inherits FixedWidthLineBase
        'record type
        <FixedWidth(1, 2)>
        Public Property RecordIdentifier As Integer
        <FixedWidth(3, 6)>
        Public Property VolumeNumber As Integer
        <FixedWidth(7, 14)>
        Public Property TapeSerialNumber As String
        <FixedWidth(15, 18)>
        Public Property InstallationIDCodeFrom As String
        <FixedWidth(19, 22)>
        Public Property InstallationIDCode As Integer
        <FixedWidth(23, 28, DateFormat:="yyMMdd")>
        Public Property CreationDate As DateTime
        <FixedWidth(29, 34, DateFormat:="yyMMdd")>
        Public Property PurgeDate As DateTime
        <FixedWidth(35, 38)>
        Public Property InstallationGenerationNumber As Integer
        <FixedWidth(39, 42)>
        Public Property BlockLength As Integer
        <FixedWidth(43, 46)>
        Public Property RecordLength As Integer
        <FixedWidth(47, 56)>
        Public Property Service As String
        <FixedWidth(57, 62)>
        Public Property BlockCount As Integer
        <FixedWidth(63, 68)>
        Public Property RecordCount As Integer
        <FixedWidth(69, 74)>
        Public Property UserHeaderTrailerCount As Integer
        <FixedWidth(75, 180)>
        Public Property Reserved1 As String

        Public Sub New()

            RecordIdentifier = RecordPreamble.Ident_InstallationTrailerRecord
            VolumeNumber = 1001
            InstallationIDCode = 21
            BlockLength = 1800
            RecordLength = 180
            Service = "MAGTAPE"
            InstallationGenerationNumber = 1
        End Sub

    End Class

    ''' <summary>
    ''' Its dates, sequence fields, user code and service type are all overwritten by
    ''' UpdateHeadersTrailers, so the constructor defaults only matter for a file generated without
    ''' that call.
    ''' </summary>
    Public Class UserHeaderRecord

        Inherits FixedWidthLineBase

        'record type
        <FixedWidth(1, 2)>
        Public Property RecordIdentifier As Integer
        <FixedWidth(3, 6)>
        Public Property UserCode As String
        <FixedWidth(7, 12, DateFormat:="yyMMdd")>
        Public Property CreationDate As DateTime
        <FixedWidth(13, 18, DateFormat:="yyMMdd")>
        Public Property PurgeDate As DateTime
        <FixedWidth(19, 24, DateFormat:="yyMMdd")>
        Public Property FirstActionDate As DateTime
        <FixedWidth(25, 30, DateFormat:="yyMMdd")>
        Public Property LastActionDate As DateTime
        <FixedWidth(31, 36)>
        Public Property FirstSequenceNumber As Integer
        <FixedWidth(37, 40)>
        Public Property UserGenerationNumber As Integer
        <FixedWidth(41, 50)>
        Public Property TypeofService As String
        <FixedWidth(51, 180)>
        Public Property Reserved1 As String


        Public Sub New()

            RecordIdentifier = RecordPreamble.Ident_UserHeaderRecord
            FirstSequenceNumber = 1
            UserGenerationNumber = 1
            TypeofService = TypesOfService.SameDay

        End Sub

    End Class

    ''' <summary>
    ''' The debit and credit totals each take 12 columns. The hash takes columns 73-84, which is why
    ''' UpdateHeadersTrailers keeps only the rightmost 12 digits of the sum.
    ''' </summary>
    Public Class UserTrailerRecord

        Inherits FixedWidthLineBase
        'record type
        <FixedWidth(1, 2)>
        Public Property RecordIdentifier As Integer
        <FixedWidth(3, 6)>
        Public Property UserCode As String
        <FixedWidth(7, 12)>
        Public Property FirstSequenceNumber As Integer
        <FixedWidth(13, 18)>
        Public Property LastSequenceNumber As Integer
        <FixedWidth(19, 24, DateFormat:="yyMMdd")>
        Public Property FirstActionDate As DateTime
        <FixedWidth(25, 30, DateFormat:="yyMMdd")>
        Public Property LastActionDate As DateTime
        <FixedWidth(31, 36)>
        Public Property DebitRecordCount As Integer
        <FixedWidth(37, 42)>
        Public Property CreditRecordCount As Integer
        <FixedWidth(43, 48)>
        Public Property ContraRecordCount As Integer
        <FixedWidth(49, 60)>
        Public Property TotalDebitValue As Decimal
        <FixedWidth(61, 72)>
        Public Property TotalCreditValue As Decimal
        <FixedWidth(73, 84)>
        Public Property HashTotalofHomingAccountNumbers As Long
        <FixedWidth(85, 180)>
        Public Property Reserved1 As String

        Public Sub New()

            RecordIdentifier = RecordPreamble.Ident_UserTrailerRecord
            FirstSequenceNumber = 1

        End Sub

    End Class

    ''' <summary>
    ''' Amount is a Decimal in the 11 columns 48-58. NonStandardAccountNumber, in columns 131-150,
    ''' takes the place of HomingRecipientAccountNumber in the hash when the latter is not positive.
    ''' </summary>
    Public Class StandardTransactionRecord

        Inherits FixedWidthLineBase
        'record type
        <FixedWidth(1, 2)>
        Public Property RecordIdentifier As Integer
        <FixedWidth(3, 8)>
        Public Property UserBranch As Integer
        <FixedWidth(9, 19)>
        Public Property UserNominatedAccountNumber As Long
        <FixedWidth(20, 23)>
        Public Property UserCode As String
        <FixedWidth(24, 29)>
        Public Property UserSequenceNumber As Integer
        <FixedWidth(30, 35)>
        Public Property HomingRecipientBranch As Integer
        <FixedWidth(36, 46)>
        Public Property HomingRecipientAccountNumber As Long
        <FixedWidth(47, 47)>
        Public Property TypeofAccount As Integer
        <FixedWidth(48, 58)>
        Public Property Amount As Decimal
        <FixedWidth(59, 64, DateFormat:="yyMMdd")>
        Public Property ActionDate As DateTime
        <FixedWidth(65, 66)>
        Public Property EntryClass As Integer
        <FixedWidth(67, 67)>
        Public Property TaxCode As Integer
        <FixedWidth(68, 69)>
        Public Property Reserved1 As Integer
        <FixedWidth(70, 70)>
        Public Property Reserved2 As Integer
        <FixedWidth(71, 100)>
        Public Property ToAccountReference As String
        <FixedWidth(101, 130)>
        Public Property HomingRecipientAccountName As String
        <FixedWidth(131, 150)>
        Public Property NonStandardAccountNumber As Long
        <FixedWidth(151, 166)>
        Public Property Reserved3 As String
        <FixedWidth(167, 168)>
        Public Property HomingInstitution As Integer
        <FixedWidth(169, 180)>
        Public Property Reserved4 As String

        ''' <summary>
        ''' A new record is a collection transaction with identifier 50, so UpdateHeadersTrailers
        ''' counts it as a debit. Its account type is 1 and its homing institution is 21.
        ''' </summary>
        Public Sub New()

            RecordIdentifier = RecordPreamble.Ident_CollectionTransactionRecord
            TypeofAccount = AccountTypes.CurrentCheque

            HomingInstitution = 21

        End Sub

    End Class

    ''' <summary>
    ''' Matches the transaction layout for columns 1-66. UserBranchCode occupies the columns used
    ''' for the homing branch, and the columns from 101 hold the nominated account name that
    ''' ParseFile reads from the first contra.
    ''' </summary>
    Public Class ContraRecord

        Inherits FixedWidthLineBase
        'record type
        <FixedWidth(1, 2)>
        Public Property RecordIdentifier As Integer
        <FixedWidth(3, 8)>
        Public Property UserBranch As Integer
        <FixedWidth(9, 19)>
        Public Property UserNominatedAccountNumber As Long
        <FixedWidth(20, 23)>
        Public Property UserCode As String
        <FixedWidth(24, 29)>
        Public Property UserSequenceNumber As Integer
        <FixedWidth(30, 35)>
        Public Property UserBranchCode As Integer
        <FixedWidth(36, 46)>
        Public Property UserNominatedAccountNumber2 As Long
        <FixedWidth(47, 47)>
        Public Property TypeofAccount As Integer
        <FixedWidth(48, 58)>
        Public Property Amount As Decimal
        <FixedWidth(59, 64, DateFormat:="yyMMdd")>
        Public Property ActionDate As DateTime
        <FixedWidth(65, 66)>
        Public Property EntryClass As Integer
        <FixedWidth(67, 70)>
        Public Property Reserved1 As Integer
        <FixedWidth(71, 100)>
        Public Property UserReference As String
        <FixedWidth(101, 130)>
        Public Property NominatedUserAccountName As String
        <FixedWidth(131, 180)>
        Public Property Reserved2 As String

        ''' <summary>
        ''' Identifier 52 makes UpdateHeadersTrailers count the record as a credit. Entry class
        ''' defaults to 10 and account type to 1.
        ''' </summary>
        Public Sub New()

            RecordIdentifier = RecordPreamble.Ident_CollectionContraRecord
            EntryClass = 10
            TypeofAccount = AccountTypes.CurrentCheque

        End Sub

    End Class

End Class
End Namespace
