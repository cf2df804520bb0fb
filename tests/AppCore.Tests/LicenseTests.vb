Imports Xunit

''' <summary>
''' The licence model: trial, expiry, clock checks and refused keys. No test makes a key that the
''' checks accept.
''' </summary>
Public Class LicenseTests

    <Fact>
    Public Sub TrialIsOneCompanyAndTurnsExpressAfter150AuditNumbers()
        Dim lic As New License
        Assert.True(lic.IsTrialLicense)
        Assert.Equal(1, lic.CompanyCount)
        Assert.True(lic.Modules.GL)

        lic.MaxAuditNo = 150
        lic.CheckExpiry()
        Assert.True(lic.IsTrialLicense)

        lic.MaxAuditNo = 151
        lic.CheckExpiry()
        Assert.Equal(License.ProgramEdition.Express, lic.Edition)
        Assert.False(lic.Modules.GL)
        Assert.True(lic.Modules.Invoice)
    End Sub

    Private Shared Function Enterprise(expiry As Date) As License
        Dim lic As New License With {.Edition = License.ProgramEdition.Enterprise, .ExpiryDate = expiry}
        lic.CheckExpiry()
        Return lic
    End Function

    <Fact>
    Public Sub ExpiresAfterTheExpiryMonth()
        Assert.False(Enterprise(Utils.DateFirstDayOfMonth(Today)).Expired)
        Dim lic = Enterprise(Utils.DateFirstDayOfMonth(Today).AddDays(-1))
        Assert.True(lic.Expired)
        Assert.Equal("License has expired", lic.ExpiredReason)
    End Sub

    <Fact>
    Public Sub ClockSetBackExpires()
        Dim lic As New License With {.Edition = License.ProgramEdition.Enterprise, .ExpiryDate = Today.AddYears(1), .license_datelast = Today.AddDays(1)}
        lic.CheckExpiry()
        Assert.True(lic.Expired)
        Assert.Equal("Computer date has been set back", lic.ExpiredReason)
    End Sub

    <Theory>
    <InlineData("", "Licensekey Empty")>
    <InlineData("X-ABC-DEF", "First characters not number")>
    <InlineData("7-ABC-DEF", "License Version Unknown")>
    <InlineData("2-ABC-D0F-GHJ-KLM-NPQ", "License Key Malformed")>
    <InlineData("2-ABC-DEF-GHJ-KLM-NPQ-RST", "License Key Invalid")>
    <InlineData("3-ABC-DEF-GHJ-KLM-NPQ-RST-UVW", "License Key Invalid")>
    Public Sub BadKeyGivesAnExpiredInvalidLicence(key As String, reason As String)
        Dim lic = License.ForLicenseKey(key)
        Assert.Equal(License.ProgramEdition.InvalidLicense, lic.Edition)
        Assert.True(lic.Expired)
        Assert.Equal(reason, lic.ExpiredReason)
        Assert.False(lic.Modules.Stock)
    End Sub

    <Fact>
    Public Sub AlteredLicenceFileIsRefused()
        Dim lic = License.ForLicenseFile(Convert.ToBase64String(New Byte(47) {}))
        Assert.False(lic.isValid)
        Assert.Equal("Error Decoding License File - Modification Suspected", lic.isNotValidReason)
    End Sub

    <Fact>
    Public Sub VersionTwoKeyRefusesMoreThan127Companies()
        Dim lic As New License With {.Edition = License.ProgramEdition.Enterprise, .CompanyCount = 128, .ExpiryDate = Today.AddYears(1)}
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() lic.GenerateV2LicenseKey(1))
    End Sub

End Class
