Imports System.Globalization
Imports Xunit

''' <summary>
''' Excel and CSV export and import, the JSON helpers, date text and the hybrid encryption.
''' </summary>
Public Class FileAndTextTests

    Private Shared Function TempFile(ext As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "actest_" & Guid.NewGuid.ToString("N") & ext)
    End Function

    <Fact>
    Public Sub ExcelRoundTripKeepsRowsAndWorksFormulas()
        Dim fn = TempFile(".xlsx")
        Dim rs As New List(Of Dictionary(Of String, Object)) From {
            New Dictionary(Of String, Object) From {{"code", "00123"}, {"qty", 2}, {"price", 3.5}, {"total", "@[qty]*[price]"}},
            New Dictionary(Of String, Object) From {{"code", "B"}, {"qty", 4}, {"price", 1}}}
        Try
            XLSWriter.WriteRSToXLS(fn, rs)
            Dim back = XLSReader.RSfromXLS(fn)
            Assert.Equal(2, back.Count)
            Assert.Equal("00123", back(0)("code"))
            Assert.Equal(4.0, CDbl(back(1)("qty")))
            Assert.Null(back(1)("total"))
            Using p As New OfficeOpenXml.ExcelPackage(New IO.FileInfo(fn))
                Assert.Equal("B2*C2", p.Workbook.Worksheets(1).Cells("D2").Formula)
            End Using
        Finally
            IO.File.Delete(fn)
        End Try
    End Sub

    <Fact>
    Public Sub CsvQuotesTextAndWritesInvariantNumbersAndDates()
        Dim fn = TempFile(".csv")
        Dim saved = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            CSVWriter.WriteRSToCSV(fn, New List(Of Dictionary(Of String, Object)) From {
                New Dictionary(Of String, Object) From {{"name", "say ""hi"""}, {"amount", 1234.5D}, {"day", New Date(2024, 2, 9)}},
                New Dictionary(Of String, Object) From {{"name", Nothing}, {"extra", 7}}})
            Assert.Equal({"""name"",""amount"",""day"",""extra""", """say """"hi"""""",1234.50,2024/02/09,", ",,,7"}, IO.File.ReadAllLines(fn))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = saved
            IO.File.Delete(fn)
        End Try
    End Sub

    Public Class Sample
        Public Property Name As String
        Public Property [When] As Date
        Public Property Amount As Decimal
    End Class

    <Fact>
    Public Sub JsonStorableObjectRoundTrips()
        Dim s = DataTransfer.JsonStorableObject(New Sample With {.Name = "x", .[When] = New Date(2024, 5, 6, 7, 8, 9), .Amount = 1.25D})
        Assert.StartsWith("json|", s)
        Dim back = DataTransfer.DecodeStorableObject(Of Sample)(s)
        Assert.Equal(New Date(2024, 5, 6, 7, 8, 9), back.[When])
        Assert.Equal(1.25D, back.Amount)
        Assert.Null(DataTransfer.DecodeStorableObject(Of Sample)(s.Substring(5)))
        Assert.Equal(1.25D, UtilClasses2.DeSerializeJson(Of Sample)(UtilClasses2.SerializeJson(back)).Amount)
    End Sub

    <Fact>
    Public Sub DateTextIsTheSameInAnyCulture()
        Dim saved = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("ar-SA")
        Try
            Assert.Equal("09-02-2024", Utils.date2string(New Date(2024, 2, 9)))
            Assert.Equal(New Date(2024, 2, 9), Utils.string2date("09-02-2024"))
            Assert.Equal("09-02-2024 13:05", Utils.datetime2string(New Date(2024, 2, 9, 13, 5, 59)))
            Assert.Throws(Of FormatException)(Function() Utils.string2date("9-2-2024"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub HybridEncryptionDecryptsWithThePrivateKeyOnly()
        Dim text = New String("a"c, 5000) & " ✓"
        Dim enc = Utils.EncryptUsingSIPublicKey(text)
        Dim priv As New Encryption.Asymmetric.PrivateKey
        priv.LoadFromXml(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestPrivateKey.xml")))
        Assert.Equal(text, Utils.DecryptUsingSIPrivateKey(enc, priv))

        Dim other As New Encryption.Asymmetric.PrivateKey
        Using rsa As New Security.Cryptography.RSACryptoServiceProvider(2048)
            other.LoadFromXml(rsa.ToXmlString(True))
        End Using
        Assert.ThrowsAny(Of Exception)(Function() Utils.DecryptUsingSIPrivateKey(enc, other))
    End Sub

    <Fact>
    Public Sub DownloadReportsProgressAndWritesTheFile()
        Dim port As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start() : port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port : probe.Stop()
        Dim body = Text.Encoding.ASCII.GetBytes(New String("x"c, 20000))
        Using http As New Net.HttpListener
            http.Prefixes.Add($"http://127.0.0.1:{port}/")
            http.Start()
            Dim serve = Threading.Tasks.Task.Run(Sub()
                                                     Dim ctx = http.GetContext()
                                                     ctx.Response.ContentLength64 = body.Length
                                                     ctx.Response.OutputStream.Write(body, 0, body.Length)
                                                     ctx.Response.Close()
                                                 End Sub)
            Dim fn = TempFile(".bin")
            Dim d As New DownloadURLwithProgress($"http://127.0.0.1:{port}/file")
            Dim last = -1
            AddHandler d.Progress, Sub(perc, status) last = Math.Max(last, perc)
            Try
                d.DownloadToFile(fn)
                serve.Wait()
                Assert.Equal(body.Length, New IO.FileInfo(fn).Length)
                Assert.Equal(100, last)
            Finally
                IO.File.Delete(fn)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ValidatorsGiveTheReason()
        Assert.Equal("Email has spaces before or after", DataValidations.IsValidEmail(" a@b.com").Msg)
        Assert.False(DataValidations.IsValidEmail("a@@b").Valid)
        Assert.True(DataValidations.IsValidEmail("anna@example.com").Valid)
        Assert.Equal("Number less than 10 digits", DataValidations.IsValidCellphoneNumber("082123").Msg)
    End Sub

End Class
