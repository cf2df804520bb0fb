Imports FirebirdSql.Data.FirebirdClient

' The tests set process-wide values (service addresses, the certificate callback), so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A new company database made by the DataSchema engine on the local server (in the temp folder,
''' which the firebird user can write), opened and started through AppClass as the backend opens a
''' database, with a loopback stand-in server (stubs/IntegrationServers) beside it; both go on
''' Dispose.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "inttest_" & Guid.NewGuid.ToString("N") & ".fdb")
    Public ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "inttest_" & Guid.NewGuid.ToString("N"))).FullName
    Public ReadOnly App As AppCore.AppClass
    Public ReadOnly Server As IntegrationServers.Server

    Public Sub New()
        App = New AppCore.AppClass("127.0.0.1", Path)
        Dim sync As New DataSchema.ddSync("test", App.getFirebirdConnectionStringBuilder())
        sync.CreateDB()
        sync.CloseConnection()
        App.Start()
        ' A new database holds no tax system; the company's own is set up here: South African VAT
        ' with its output, input and not-applicable types, a branch on the seeded warehouse and the
        ' rand as the default currency.
        Dim ddx = NewContext()
        ddx.runSQL("INSERT INTO C_TAX_SYSTEM (TAXSYSTEMNO, DESCRIPTION, NAME_SHORT, NAME_LONG, INCLUSIVE, FIXED) VALUES (1, 'VAT', 'VAT', 'Value Added Tax', 0, 1)")
        ddx.runSQL("INSERT INTO C_VATTABLE (DESCRIPTION, IDENTIFICATION, RATE, RATE_PER, VATKODE, TAXSYSTEMNO, FIXED) VALUES ('Standard Output', 'O', 0.15, 15, 'O', 1, 1)")
        ddx.runSQL("INSERT INTO C_VATTABLE (DESCRIPTION, IDENTIFICATION, RATE, RATE_PER, VATKODE, TAXSYSTEMNO, FIXED) VALUES ('Standard Input', 'I', 0.15, 15, 'I', 1, 1)")
        ddx.runSQL("INSERT INTO C_VATTABLE (DESCRIPTION, IDENTIFICATION, RATE, RATE_PER, VATKODE, TAXSYSTEMNO, FIXED) VALUES ('Not Applicable', 'N', 0, 0, 'N', 1, 1)")
        ddx.runSQL("INSERT INTO C_BRANCHES (BRANCH_NAME, TRADINGNAME, WAREHOUSENO) VALUES ('Main', 'Test Trading', (SELECT MIN(WAREHOUSENO) FROM STOCK_WAREHOUSE))")
        ddx.Config.setConfig("branch.default", CStr(ddx.getSQLvalue("SELECT MAX(BRANCHNO) FROM C_BRANCHES")))
        ddx.runSQL("INSERT INTO C_CURRENCY (DESCRIPTION, ISO_CURRENCY_CODE, BASE_ROE, IS_ACTIVE) VALUES ('Rand', 'ZAR', 1, 1)")
        ddx.Config.setConfig("app.currency.default", CStr(ddx.getSQLvalue("SELECT MAX(CURRENCYNO) FROM C_CURRENCY")))
        ddx.Config.setConfig("tax.system", "1")
        Server = IntegrationServers.Server.StartOnFreePort(Folder)
    End Sub

    Public ReadOnly Property ServerUrl As String
        Get
            Return Server.Url.TrimEnd("/"c)
        End Get
    End Property

    Public Function NewContext() As MelreDorContext
        Return New MelreDorContext(App, App.getFirebirdConnectionStringBuilder().ToString)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
        FbConnection.ClearAllPools()
        IO.File.Delete(Path)
        IO.Directory.Delete(Folder, True)
        IO.File.Delete(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "sibackend", "settings", "smartplus_" & App.DatabaseName & ".xml"))
    End Sub
End Class
