''' <summary>
''' Keeps a registry of named settings, each registered in the constructor with a type, a
''' description, default text and a flag saying whether the value lives on this machine or in the
''' database. Server settings are rows of C_CONFIG mirrored in an InMemoryCache, and local ones are
''' kept in a CSettings store named after the database. Every value read goes through getConfigStr,
''' which serves a server value from the cache or reloads the whole table into it, reads local
''' values directly, and falls back to the registered default or, for inheriting settings, to
''' another setting's value; typed getters then parse that text. Writes go through setConfig, which
''' normalizes the value by type with TransformValue, replaces or removes the row or local entry and
''' refreshes the cache. A key must be registered before any read or write, and one lock serializes
''' CSettings access, bulk loads and writes.
''' </summary>
Public Class SmartConfig
    ''' <summary>
    ''' A value type: every entry taken out of _configuration is an independent copy, which is why
    ''' the constructor writes an entry back with the dictionary indexer after changing its
    ''' inheritance fields, and why getConfigStr can change a local copy's default without touching
    ''' the registry.
    ''' </summary>
    Public Structure ConfigSetting
        ''' <summary>
        ''' Lookup name, identical to the dictionary key the entry is stored under; it is also the
        ''' CKEY of the server row and the setting name used in the local CSettings store.
        ''' </summary>
        Dim key As String
        ''' <summary>
        ''' Default held as text that TransformValue has already normalized at registration: numbers
        ''' are validated (empty becomes "0"), dates are rewritten by date2string or
        ''' datetime2string, and durations become a tick count, so getters parse a default the same
        ''' way as a stored value.
        ''' </summary>
        Dim defaultvalue As String
        ''' <summary>
        ''' Chooses both how setConfig validates and normalizes incoming text and which typed getter
        ''' getConfig dispatches to.
        ''' </summary>
        Dim type As ConfigSettingTypes
        ''' <summary>
        ''' Human-readable label returned by getDescription; CheckIfIsValidGlAccount puts it at the
        ''' start of its error message.
        ''' </summary>
        Dim description As String
        ''' <summary>
        ''' True keeps the value in this machine's CSettings store and never in the cache; False
        ''' keeps it in the C_CONFIG table, mirrored in the in-memory cache.
        ''' </summary>
        Dim local As Boolean
        ''' <summary>
        ''' When True, a missing or empty stored value is replaced at read time by the current value
        ''' of the setting named in DefaultFromOtherSettingKey instead of the registered default;
        ''' the bulk loader caches such settings as empty text, and getConfigStr substitutes the
        ''' parent's value when it meets that empty text.
        ''' </summary>
        Dim isDefaultFromOtherSetting As Boolean
        ''' <summary>
        ''' Key of the setting to inherit from; it may itself inherit, as
        ''' quote.proforma.report.email.from does through quote.report.email.from, and getConfigStr
        ''' follows the chain by recursion.
        ''' </summary>
        Dim DefaultFromOtherSettingKey As String
    End Structure

    ''' <summary>
    ''' Holds the text of server settings only; it is filled for every server key by
    ''' _BulkLoadFromDB, updated one key at a time by getConfigStr and setConfig, and emptied by
    ''' ClearCache so the next server read reloads the table.
    ''' </summary>
    Private _cache As InMemoryCache
    ''' <summary>
    ''' One object for the whole instance; it serializes CSettings reads and writes, bulk table
    ''' loads, setConfig writes and the existence checks against glaccount and stgroups.
    ''' </summary>
    Private _lock = New Object()
    Private _app As AppClass
    ''' <summary>
    ''' When True, setConfig persists nothing and only updates the cache, while getConfigStr ignores
    ''' the cache for server settings and reloads the table on every read.
    ''' </summary>
    Public _testmode As Boolean = False
    Private Shared myInstance As SmartConfig

    ''' <summary>
    ''' str and bool values are stored as given; int, glacc, deci and bigint are checked as numbers;
    ''' datum and datetime are reformatted; timespan is stored as a tick count. glacc reads as an
    ''' Integer like int, but setConfig also writes it to the glaccno column and keeps no row for
    ''' zero.
    ''' </summary>
    Public Enum ConfigSettingTypes
        [str]
        [bool]
        [int]
        datum
        [glacc]
        [deci]
        [datetime]
        [timespan]
        [bigint]
    End Enum

    ''' <summary>
    ''' Store for local settings, addressed by the application name "smartplus_" plus the database
    ''' name and the section "smart", so each database gets its own machine-level values.
    ''' </summary>
    Private xmlsettings As New CSettings
    ''' <summary>
    ''' Registry of every setting, filled by the constructor; registering a key twice keeps the
    ''' later entry, and every getter and setConfig throws KeyNotFoundException for a key that was
    ''' never registered.
    ''' </summary>
    Private _configuration As New System.Collections.Concurrent.ConcurrentDictionary(Of String, ConfigSetting)

    ''' <summary>
    ''' After this, the next server read finds nothing cached and triggers a full reload of C_CONFIG
    ''' through _BulkLoadFromDB, so values changed in the table since the last load are seen.
    ''' </summary>
    Public Sub ClearCache()
        _cache.Clear()
    End Sub

    ''' <summary>
    ''' Each call asks the application for a fresh database context; the one-argument setConfig,
    ''' IsValidGlAccount, IsValidStockGroup and the bulk loader all depend on it.
    ''' </summary>
    Private Function newMelreDorContext() As AppCore.BasicDBData
        Return _app.newMelreDorContext
    End Function

    ''' <summary>
    ''' Writes fixed starting values to the table for a fresh database, several of which differ from
    ''' the registered defaults: invoice.allow_zero_cost is registered True but written False,
    ''' dbserviceitem.itemcode.unique is registered False but written True, and
    ''' salesorder.stockallocationmode is registered "A" but written "E". Boolean arguments reach
    ''' setConfig as the text "True" or "False". Each call opens its own database context and
    ''' replaces the row for that key; in test mode only the cache changes.
    ''' </summary>
    Public Sub SetNewDatabaseDefaults()
        setConfig("salesorder.stockallocationmode", "E")
        setConfig("salesorder.onorder.allocation.enabled", False)
        setConfig("dbserviceitem.itemcode.unique", True)
        setConfig("invoice.allow_zero_cost", False)
        setConfig("invoice.line.allow_below_cost", False)
        setConfig("stock.newitem.sales_wholeqty_only", True)
        setConfig("invoice.line.allow_below_stockgroup_min_markup", False)
        setConfig("stock.warehouse.transfer.reserve_stock", True)
        ' The two jobcard update flags are registered False and switched on here, while
        ' jobcard.inv.group and jobcard.rpt.condition are registered True and switched off, so a
        ' new database differs from one that simply has no rows.
        setConfig("jobcard.lastservicedate.update", True)
        setConfig("jobcard.lastcounter.update", True)
        setConfig("jobcard.inv.group", False)
        setConfig("jobcard.rpt.condition", False)

    End Sub

    ''' <summary>
    ''' Shared across every instance and never reset, so the printer found on the first call stays
    ''' in use for the rest of the process.
    ''' </summary>
    Private Shared _DefaultPrinterName As String = Nothing
    ''' <summary>
    ''' A newly constructed PrinterSettings starts out pointing at the system default printer, so
    ''' its PrinterName is read once and remembered in _DefaultPrinterName.
    ''' </summary>
    Private Shared Function GetDefaultPrinterName() As String
        If _DefaultPrinterName Is Nothing Then
            Dim PrinterSettings As New System.Drawing.Printing.PrinterSettings
            _DefaultPrinterName = PrinterSettings.PrinterName
        End If
        Return _DefaultPrinterName
    End Function

    ''' <summary>
    ''' Binds to the application, creates the cache scoped by the names "config", the server host
    ''' and the database, then registers every setting. Registration only fills the dictionary
    ''' through addItem and TransformValue; no getter or setConfig runs here, so the table and the
    ''' CSettings store are first touched on the first read or write. Any key read or written
    ''' elsewhere must appear in this list.
    ''' </summary>
    Friend Sub New(app As AppClass)
        _app = app
        _cache = New AppCore.InMemoryCache("config", app.ServerInfo.server_hostname, app.DatabaseName)

        ' Looked up once and used as the default of every printer setting below, so those defaults
        ' name whichever printer was the system default when the process first asked.
        Dim defaultPrinter = GetDefaultPrinterName()

        ' addServer and addLocal pick an overload from the default's type: Boolean registers a
        ' bool setting, Integer an int, Decimal a deci, Date a datum, TimeSpan a timespan and
        ' String a str. The default is then handed on as text, so False is stored as "False" and 1
        ' as "1".
        addServer("app.hide_branding", "hide belbetra name, etc", False)
        addLocal("app.printer.card", "card printer", defaultPrinter)
        addLocal("app.printer.label", "label printer", defaultPrinter)
        addServer("app.currency.default", "default currency", 1)
        addServer("app.currency.exchangebase", "default currency", 1)
        addServer("app.currency.usemultiple", "Use Multiple Currencies", False)
        addServer("app.currency.allow_roe_change_on_invoice", "Allow RoE change on invoice", True)

        addLocal("app.skin", "Skin", "Blue")
        addLocal("app.use_tabs", "Use Tabs", False)
        ' An empty String default stays empty through TransformValue, so getConfigStr returns an
        ' empty string for app.uuid until something stores a value on this machine.
        addLocal("app.uuid", "", "")
        addLocal("app.lookups.autorefresh", "", True)
        addServer("app.user.idleautologout", "", 0)
        addServer("app.user.idleautologout.closeforms", "", False)
        addServer("app.formlocking.strict", "Do not allow continue when form in use", True)
        addLocal("app.grid.multiselectcolumnfilter", "", True)

        ' Passing the type explicitly selects the overload with an Object default; each of these
        ' dashboard targets is a str setting whose default is empty text.
        addServer("dashboard.target.MarginOfSafety", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.BreakEvenPerMonth", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.BreakEven", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.CashConversionCycle", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.DaysInventoryOutstanding_DIO", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.InventoryTurnoverRatio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.DaysPayableOutstanding_DPO", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.AccountsPayableTurnoverRatio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.DaysSalesOutstanding_DSO", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.AccountsReceivablesTurnoverRatio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.CapitalTurnover", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.TotalAssetTurnover", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.FixedAssetTurnover", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.NetSalesToWorkingCapital_CapitalTurnover", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.InventoryToWorkingCapitalRatio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.CurrentLiabilityRatio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.FixedAssetsToNetWorth", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.CapitalizationRatio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.NonCurrentAssetsToNetWorth", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.LongTermDebtToEquity", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.DebtEquityRatio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.DebtRatio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.CashRatio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.quickratio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.currentratio", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.GMROI", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.ReturnOnCapitalEmployed", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.ReturnOnAssets", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.roe", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.InterestCoverageRatio_ICR", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.NetOperatingProfitPerc", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.ebitda", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.nettprofitmargin", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.grossprofitmargin", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.grossprofit", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.AltmanZScore", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.grossoperatingprofitmargin", "", ConfigSettingTypes.str, "")
        addServer("dashboard.target.NBPT", "", ConfigSettingTypes.str, "")
        ' This key was already registered earlier in the dashboard list; the dictionary indexer
        ' replaces that entry, and both registrations carry the same type, description and
        ' default, so the registry ends up with one entry for it.
        addServer("dashboard.target.DaysInventoryOutstanding_DIO", "", ConfigSettingTypes.str, "")

        '---------Server
        addItem("server.name", ConfigSettingTypes.str, "Server Name", "defServerName", True)

        ' branch.default is stored in the table and reads the same on every machine, while
        ' branch.default.local on the next line is kept per machine; Branch_Default_No and
        ' Branch_Default_Local_No wrap these two keys.
        addServer("branch.default", "Default Branch", 0)
        addLocal("branch.default.local", "Default Branch Local", 0)

        addServer("company.report.header.use_image", "Use image as company header", False)

        'Emails
        addServer("email.smtp.server", "SMTP server", "")
        addServer("email.smtp.username", "SMTP username", "")
        addServer("email.smtp.password", "SMTP password", "")
        addServer("email.smtp.use_ssl", "SMTP SSL", False)
        addServer("email.smtp.implicit_tls", "", False)
        addServer("email.smtp.port", "SMTP port", 25)
        addServer("email.from.default", "Default From Email", "")
        addServer("email.delay", "Millisecond delay between messages", 200)
        addServer("email.batchsize", "Number of emails per SMTP session", 50)
        addServer("email.report.zip", "Zip Reports", False)
        addServer("email.report.encrypt", "Encrypt Reports", True)
        addServer("email.report.view_password_option", "", "none") '"none","user","server"
        addLocal("email.use_outlook_if_available", "Use Outlook If Available", True)
        addLocal("email.use_si_sendemail", "Use SI send email", False)

        addServer("email.company_wide.CC", "", "")
        addServer("email.company_wide.BCC", "", "")

        'SMS
        addServer("sms.provider", "", "clickatell") '"clickatell|mymobileapi|bulksms.com"
        addServer("sms.clickatell.username", "clickatell username", "")
        addServer("sms.clickatell.password", "clickatell password", "")
        addServer("sms.clickatell.http_api_id", "clickatell username", "")
        addServer("sms.smsportal.username", "smsportal username", "")
        addServer("sms.smsportal.password", "smsportal password", "")
        addServer("sms.bulksmscom.username", "bulksms.com username", "")
        addServer("sms.bulksmscom.password", "bulksms.com password", "")
        addServer("sms.foneworx.username", "foneworx username", "")
        addServer("sms.foneworx.password", "foneworx password", "")

        addServer("sms.clickatell2.api_key", "clickatell API Key", "")


        ' addItem with ConfigSettingTypes.int and an empty default: TransformValue turns the empty
        ' text into "0", so the registered default is zero.
        addItem("rts.courierexpense.glaccount", ConfigSettingTypes.int, "RTS Courier Expense GL Account", "", False)
        addServer("rts.pending.warehouse", "RTS Pending Warehouse", 0)
        addServer("rts.pending.enable", "", False)

        ' These label keys hold display text, not flags, so they are read with getConfigStr;
        ' Boolean.TryParse would reject both the stored value and the default.
        addServer("rts.label.custom_bool_1", "custom_bool_1", "Custom Bool 1")
        addServer("rts.label.custom_bool_2", "custom_bool_2", "Custom Bool 2")

        '---------Servers Settings
        'dbMaster
        addItem("dbmaster.label.lease", ConfigSettingTypes.str, "DbMaster Lease ", "Lease", False)
        addItem("dbmaster.label.rental", ConfigSettingTypes.str, "DbMaster Rental Label ", "Rental", False)
        ' The Boolean True arrives at addItem's String parameter as "True", and bool settings pass
        ' through TransformValue unchanged, so that text is the registered default.
        addItem("dbmaster.refund", ConfigSettingTypes.bool, "Allow Refunds ", True, False)
        addItem("dbmaster.label.creditapp", ConfigSettingTypes.str, "DbMaster Credit App ", "Credit App", False)
        addItem("dbmaster.label.suretyship", ConfigSettingTypes.str, "Nie nodig nie ", "Suretyship", False)
        addItem("dbmaster.label.guarantee", ConfigSettingTypes.str, "DbMaster Credit App ", "Guarantee", False)
        addItem("dbmaster.label.iddocument", ConfigSettingTypes.str, "DbMaster Credit App ", "Id Document", False)
        addItem("dbmaster.label.proof", ConfigSettingTypes.str, "Nie nodig nie ", "Proof of Address", False)
        addItem("dbmaster.label.sundries", ConfigSettingTypes.str, "Nie nodig nie ", "Sundries", False)
        addItem("dbmaster.label.StatusNo1", ConfigSettingTypes.str, "DbMaster Status No1 Label ", "Classification", False)
        addItem("dbmaster.label.StatusNo2", ConfigSettingTypes.str, "DbMaster Status No2 Label ", "Status No2", False)
        addItem("dbmaster.label.group", ConfigSettingTypes.str, "Nie nodig nie ", "Business Industry", False)
        addItem("dbmaster.label.groupdifno", ConfigSettingTypes.str, "Nie nodig nie", "Group Diff", False)
        addItem("dbmaster.label.groupsize", ConfigSettingTypes.str, "Nie nodig nie", "Business Size", False)
        addItem("dbmaster.label.interaction", ConfigSettingTypes.str, "Nie nodig nie", "Contact Preferences", False)
        addItem("dbmaster.label.leadrating", ConfigSettingTypes.str, "Nie nodig nie ", "Lead Rating", False)
        addItem("dbmaster.label.leadsource", ConfigSettingTypes.str, "Nie nodig nie ", "Lead Source", False)
        addItem("dbmaster.label.leadstatus", ConfigSettingTypes.str, "Nie nodig nie ", "Lead Status", False)
        addItem("dbmaster.label.salespipeline", ConfigSettingTypes.str, "Nie nodig nie ", "Sales PipeLine", False)
        addItem("dbmaster.label.area", ConfigSettingTypes.str, "Nie nodig nie ", "Sales Area", False)
        addItem("dbmaster.label.route", ConfigSettingTypes.str, "Nie nodig nie ", "Sales Route", False)
        addServer("dbmaster.label.custom_int_1", "custom_int_1", "Custom int 1")
        addServer("dbmaster.label.custom_int_2", "custom_int_2", "Custom int 2")
        addServer("dbmaster.label.custom_int_3", "custom_int_3", "Custom int 3")
        addServer("dbmaster.label.custom_int_4", "custom_int_4", "Custom int 4")
        addServer("dbmaster.label.custom_date_1", "custom_date_1", "Custom date 1")
        addServer("dbmaster.label.custom_date_2", "custom_date_2", "Custom date 2")
        addServer("dbmaster.label.custom_date_3", "custom_date_3", "Custom date 3")
        addServer("dbmaster.label.custom_date_4", "custom_date_4", "Custom date 4")
        addServer("dbmaster.label.custom_str_1", "custom_str_1", "Custom str 1")
        addServer("dbmaster.label.custom_str_2", "custom_str_2", "Custom str 2")
        addServer("dbmaster.label.custom_str_3", "custom_str_3", "Custom str 3")
        addServer("dbmaster.label.custom_str_4", "custom_str_4", "Custom str 4")
        addServer("dbmaster.label.custom_bool_1", "custom_bool_1", "Custom bool 1")
        addServer("dbmaster.label.custom_bool_2", "custom_bool_2", "Custom bool 2")
        addServer("dbmaster.label.custom_bool_3", "custom_bool_3", "Custom bool 3")
        addServer("dbmaster.label.custom_bool_4", "custom_bool_4", "Custom bool 4")
        'DBserviceItem Label
        addServer("dbserviceitem.label.registration", "Registration No:", "Registration No:")
        addServer("dbserviceitem.label.engine", "Engine No:", "Engine No.:")
        addServer("dbserviceitem.label.vin", "VIN No:", "VIN No:")
        addServer("dbserviceitem.label.make", "Make:", "Make:")
        addServer("dbserviceitem.label.model", "Model:", "Model:")
        addServer("dbserviceitem.label.serie", "Serie No:", "Serie No:")
        addServer("dbserviceitem.label.weight", "Weight:", "Weight:")
        addServer("dbserviceitem.label.service", "service:", "Service:")
        addServer("dbserviceitem.label.custom_bool_1", "", "Custom Bool 1")
        addServer("dbserviceitem.label.custom_bool_2", "", "Custom Bool 2")
        addServer("dbserviceitem.label.custom_bool_3", "", "Custom Bool 3")
        addServer("dbserviceitem.label.custom_bool_4", "", "Custom Bool 4")
        addServer("dbserviceitem.label.custom_heading_1", "", "Custom Heading 1")
        addServer("dbserviceitem.label.custom_date_1", "", "Custom Date 1")
        addServer("dbserviceitem.label.custom_date_2", "", "Custom Date 2")
        addServer("dbserviceitem.label.custom_date_3", "", "Custom Date 3")
        addServer("dbserviceitem.label.custom_num_1", "", "Custom Number 1")
        addServer("dbserviceitem.label.custom_num_2", "", "Custom Number 2")
        addServer("dbserviceitem.label.custom_num_3", "", "Custom Number 3")
        addServer("dbserviceitem.label.custom_str_1", "", "Custom Text 1")
        addServer("dbserviceitem.label.custom_str_2", "", "Custom Text 2")
        addServer("dbserviceitem.label.custom_str_3", "", "Custom Text 3")

        addServer("dbserviceitem.registration.required", "Registration No:", False)
        addServer("dbserviceitem.engine.required", "Engine No:", False)
        addServer("dbserviceitem.vin.required", "VIN No:", False)
        addServer("dbserviceitem.make.required", "Make:", False)
        addServer("dbserviceitem.model.required", "Model:", False)
        addServer("dbserviceitem.serie.required", "Serie No:", False)
        addServer("dbserviceitem.weight.required", "Weight:", False)
        addServer("dbserviceitem.service.required", "service:", False)

        addServer("dbserviceitem.itemcode.unique", "", False)

        addServer("dbmaster.openaccounts", "Open accounts thats paid", False)
        addServer("dbmaster.closeunpaids", "Close unpaid accounts older than ?? days", 60)

        ''---------Customers
        addLocal("customer.receipt.report", "a4 or slip or custom", "a4")
        addLocal("customer.receipt.report.autoprint", "AutoPrint", True)
        ' A Nothing default on an int setting becomes "0" in TransformValue, so a report id of
        ' zero is what readers get until one is stored.
        addItem("customer.receipt.custom", ConfigSettingTypes.int, "Custom Customer Label", Nothing, False) '<ReportID>
        addLocal("customer.receipt.printer", "Receipt Printer", defaultPrinter)

        addItem("customer.salesorderrefund.report", ConfigSettingTypes.int, "", Nothing, False) '<ReportID>

        addServer("customer.statement.day", "Default day", 30)
        addServer("customer.ageanalysis.method", "", "month_calendar") 'integer=30day,month_calendar=Calendar Month
        addServer("customer.ageanalysis.unallocated_credits_where", "", "C")

        addServer("customer.feedback.criteria1", "Feedback Criteria 1", "Speed of work")
        addServer("customer.feedback.criteria2", "Feedback Criteria 2", "Quality of work")
        addServer("customer.feedback.criteria3", "Feedback Criteria 3", "Promises kept")
        addServer("customer.feedback.criteria4", "Feedback Criteria 4", "Kept client informed")
        addServer("customer.feedback.criteria5", "Feedback Criteria 5", "Criteria 5")

        addServer("customer.statement.message", "Message to print on customer statement", "Change at Customer Settings")
        ' addServer with a String default returns the registered ConfigSetting. Because
        ' ConfigSetting is a Structure, c is a copy: setting the two inheritance fields changes
        ' only that copy, and the indexer assignment below writes it back over the entry addItem
        ' stored. Without that write-back the registry would keep isDefaultFromOtherSetting False
        ' and the setting would never inherit from email.from.default.
        Dim c As ConfigSetting = addServer("customer.statement.fromemail", "Email address statement from", "")
        c.isDefaultFromOtherSetting = True
        c.DefaultFromOtherSettingKey = "email.from.default"
        _configuration(c.key) = c
        addServer("customer.statement.bulk.print.where_total_above", "Only print where total > X", 1)
        addServer("customer.statement.bulk.print.where_negative", "Print where negative", True)
        addServer("customer.statement.bulk.print.became_0_thismonth", "Print if became 0 this month", False)
        addServer("customer.statement.email.cc", "", "")
        ' Decimal literals register deci settings; 10D reaches addItem as the text "10".
        addServer("customer.interest.rate_neg", "Interest rate on negative", 10D)
        addServer("customer.interest.rate_pos", "Interest rate on positive", 5D)
        addServer("customer.interest.days_override", "", 0)
        addItem("customer.report.label.custom", ConfigSettingTypes.int, "Custom Customer Label", Nothing, False)
        addItem("customer.report.statement.custom", ConfigSettingTypes.int, "Custom Customer Statement Report", Nothing, False)
        addLocal("customer.alert.followup", "", False)
        addServer("customer.salespipeline.conversationmode", "", False)
        addServer("customer.default.currency", "", 0)
        addServer("customer.default.salestaxoverrideno", "", 0)
        ' With an explicit type the Integer 0 goes through the Object overload and becomes "0" as
        ' a deci default.
        addServer("customer.default.creditlimit", "Default Credit Limit", ConfigSettingTypes.deci, 0)
        addServer("customer.default.active", "", False)
        addServer("customer.default.paymentterms", "", 0)
        addServer("customer.default.allocation_type", "", "A") 'A or M
        addServer("customer.default.autoreconcile", "", True)
        addServer("customer.default.branch_active_emp", "", False)
        addServer("customer.default.email_invoice_automatically", "", False)
        addServer("customer.default.email_receipt_automatically", "", False)
        addServer("customer.default.pricing_type", "", "PL")

        addServer("customer.default.is_open_item", "", False)

        ' The braces in this template stay in the text as given, since TransformValue leaves str
        ' values untouched.
        addServer("customer.statement.email.subject", "", "{trading_name} - Customer Statement - {statement_date}")
        addServer("customer.statement.email.body", "", "Please see attached your current statement")

        addServer("customer.statement.ageanalysis.use_current_date", "use current date instead of statement end date for age analysis", False)

        addServer("customer.creditlimit.requireaddress", "", True)
        addServer("customer.blockinvoicewhenoverterms", "", False)
        addLocal("customer.receipt.afterprocess.openallocation", "", False)

        addServer("customer.id.required", "", False)
        addServer("customer.cellphone.required", "", False)

        addServer("customer.bulkemail.from", "", "")
        addServer("customer.bulkemail.cc", "", "")
        addServer("customer.conversation.quick.autotimer", "", True)
        addServer("customer.id.valid_south_africa_check", "", True)
        addServer("customer.conversations.record_emails", "", True)
        addServer("customer.order_number.unique", "", False)
        ''''--------INVOICE
        addServer("invoice.line.allow_below_cost", "Allow selling item below cost", False)
        addServer("invoice.allow_zero_cost", "Allow Zero Cost price for physical items", True)
        addServer("invoice.line.allow_below_stockgroup_min_markup", "", True)
        addServer("invoice.discount.max", "Maximum Invoice Discount", 10)
        addLocal("invoice.autoprint", "Automatically print invoice", False)
        addLocal("invoice.cardpayment.extraslip.autoprint", "", False)
        addServer("invoice.discount.default", "Default discount on invoice", ConfigSettingTypes.deci, 0)
        addServer("invoice.discount.allow_on_special", "", False)
        addServer("invoice.form.preserve_date", "Tooltip Test", False)
        addLocal("invoice.show.instock", "Show InStock", False)
        addLocal("invoice.show.markupgp", "Show Markup/GP", False)
        addServer("invoice.markup.use_last_purchase_cost", "", False)
        addLocal("invoice.cashout.autoprint", "", False)
        ''printer
        addLocal("invoice.printer.slip", "Slip Printer", defaultPrinter)
        addLocal("invoice.printer.a4", "A4 Printer", defaultPrinter)
        ''report
        addLocal("invoice.report", "Invoice Report:slip,a4,slip40col", "a4") 'a4 or slip40col
        addLocal("invoice.report.account", "Invoice Report:slip,a4,slip40col", "a4") 'a4 or slip40col
        addLocal("invoice.report.basedtenderednottype", "Report to print based on Tendered not Type", False)
        addLocal("invoice.report.onaccount.copies", "Copies to print", 1)
        addLocal("invoice.report.cash.copies", "Copies to print", 1)
        ' The last argument True makes this custom report id a local int setting, so each machine
        ' keeps its own choice in its CSettings store.
        addItem("invoice.report.cash.custom", ConfigSettingTypes.int, "", Nothing, True)
        addLocal("invoice.printer.custom.cash", "Custom Cash Printer", defaultPrinter)

        addItem("invoice.report.account.custom", ConfigSettingTypes.int, "", Nothing, True)
        addLocal("invoice.printer.custom.account", "Custom Account Printer", defaultPrinter)

        addItem("invoice.report.email.custom", ConfigSettingTypes.int, "", Nothing, True)
        addItem("invoice.report.label.custom", ConfigSettingTypes.int, "", Nothing, True)
        addLocal("invoice.report.label.autoprint", "Automatically print label", False)
        addLocal("invoice.report.label.printer", "Invoice Label Printer", defaultPrinter)

        addLocal("invoice.report.showpaidinfull", "Show Paid In Full", True)
        addItem("invoice.report.printer2.report", ConfigSettingTypes.int, "", Nothing, True)
        addLocal("invoice.report.printer2.name", "", "")
        addServer("invoice.message", "Message printed at bottom of invoice", "Thank you for your support")
        addLocal("invoice.cashdrawer", "Type of cash drawer", "None") '"None", "Olivetti" 'SVS100"
        addLocal("invoice.additem.cashmode", "do not jump to line", False)
        addLocal("invoice.scancustomer.choice", "", "A") ''auto or manual
        addLocal("invoice.type.default", "", "A") ''cash or account
        addServer("invoice.default_to_customer_rep", "default_too_customer_rep", False)
        addServer("invoice.force_scan_customer", "force_scan_customer", False)
        addServer("invoice.customerlist.restrict_to_invoice_branch", "", False)
        addServer("invoice.reset_prices", "Reset prices when change to customer", False)
        addLocal("invoice.pos.customerdisplay", "what customer display", "none")
        addLocal("invoice.pos.customerdisplay.com", "what customer display com port to use", "none")
        addLocal("invoice.pos.barcodescanner", "what barcode scanner", "none")
        addLocal("invoice.pos.barcodescanner.com", "what barcode scanner com port to use", "none")
        addServer("invoice.additem.supplierstcode", "use supplier stcode also to lookup", False)
        addServer("invoice.report.slip.message", "Message printed at bottom of slip invoice", "Thank you for your support")
        addServer("invoice.report.slip.showmoredetail", "Show more detail on slip report", False)
        addServer("invoice.report.slip.showloyalty", "Show loyalty points on slip report", False)

        addServer("invoice.bankdeposit.bank", "", "")
        addServer("invoice.bankdeposit.bankaccno", "", "")

        addServer("invoice.rounding.cents", "round to x cents", 10) ' zero to turn off
        addServer("invoice.rounding.onaccount", "", False) 'also apply rounding for on account trans

        addServer("invoice.customer.paydate.update", "Update customer paydate on process", False)
        addServer("invoice.customer.duedate.default_to_paydate", "Default due date to customer pay date", False)

        addServer("invoice.scale.barcode", "", True) '13 digit with price
        addServer("invoice.scale.barcode.6digitprice", "", False)

        ' Same copy-then-write-back pattern. "No Show" stays the registered default that
        ' getDefault and ResetToDefault see, but when no own value is stored getConfigStr replaces
        ' it with the current value of email.from.default.
        c = addServer("invoice.report.email.from", "", "No Show")
        c.isDefaultFromOtherSetting = True
        c.DefaultFromOtherSettingKey = "email.from.default"
        _configuration(c.key) = c
        addServer("invoice.report.email.subject", "", "{company} - Invoice {docno}")
        addServer("invoice.report.email.body", "", "Please see {company} - Invoice {docno} attached")
        addLocal("invoice.form.stock_lookup.defaultcolumn", "Default column focus", "barcode")

        addLocal("invoice.cashup.mode.totals", "Cash Up Mode Totals", "S") ' D-Detail or S-Summary
        addLocal("invoice.cashup.autoprintslip", "Automatically Print Slip", False)
        addLocal("invoice.cashup.till.allow_process_to_holding", "", False)
        addLocal("invoice.cashup.till.allow_combined", "", True)
        addLocal("invoice.cashup.till.allow_next", "", True)
        addLocal("invoice.cashup.till.allow_save", "", True)

        addLocal("invoice.deliverynote.report", "", 0)
        addLocal("invoice.deliverynote.autoprint", "Automatically print", False)
        addLocal("invoice.deliverynote.printer", "Printer", defaultPrinter)
        addServer("invoice.change.max.check", "", False)
        addServer("invoice.change.max.value", "", 0)

        addServer("invoice.noncash.limittomaxdue", "", False)
        addServer("invoice.scan.allowpartialmatch", "", True)
        addServer("invoice.scan.ask_save_unknown_after_lookup", "", False)

        addLocal("invoice.report.cash.fixedlinecount", "", 0)
        addLocal("invoice.report.account.fixedlinecount", "", 0)

        addServer("invoice.itemlookup.allow", "", True)
        addServer("invoice.onaccount.maximum_percent", "", 100)
        addServer("invoice.recurring.autoincrese.round_down", "", False)
        addLocal("invoice.signature.capture.cash", "", False)
        addLocal("invoice.signature.capture.account", "", False)
        addLocal("invoice.signature.device", "", "mouse") '"'mouse", "penmount", "wacom"

        addLocal("invoice.signature.capture.allowskip", "", False)
        addLocal("invoice.signature.wacom.connection_type", "", "USB") 'usb or com
        addLocal("invoice.signature.wacom.usb.device", "", "")
        addLocal("invoice.signature.wacom.com.port", "", "COM1")
        addLocal("invoice.signature.wacom.com.baud", "", 128000)


        addServer("invoice.currency.default", "default invoice currency", 0)
        addLocal("invoice.paytype.cash.allow", "", True)
        addLocal("invoice.paytype.account.allow", "", True)

        addLocal("invoice.payment.cash.allow", "", True)
        addLocal("invoice.payment.cheque.allow", "", True)
        addLocal("invoice.payment.creditcard.allow", "", True)
        addLocal("invoice.payment.debitcard.allow", "", True)
        addLocal("invoice.payment.othercard.allow", "", True)
        addLocal("invoice.payment.eft.allow", "", True)
        addLocal("invoice.payment.loyalty.allow", "", True)
        addLocal("invoice.payment.voucher.allow", "", True)
        addLocal("invoice.payment.account.only", "", False)


        addLocal("invoice.payment.provider", "", "") 'experimental FUTURE - right now only pnp paylink integration

        addServer("invoice.payment.eft.bankglaccountno", "", 0)
        addServer("invoice.payment.must_use_credit_balance", "", False)
        addServer("invoice.payment.ask_use_credit_balance", "", False)
        addServer("invoice.stockcollect.signature.required", "", True)

        addLocal("invoice.stockcollect.report", "", 0)
        addLocal("invoice.stockcollect.report.autoprint", "", True)

        addLocal("invoice.stockcollect.popuponprocess", "", False)
        addServer("invoice.itemalreadyincreaseqty", "", False)

        addServer("invoice_lookup.email_selected_compose.record_in_conversation", "", False)
        addServer("invoice_lookup.email_selected_compose.mark_conversation_complete", "", False)
        addServer("invoice_lookup.email_selected_compose.texttemplateno", "", 0)

        '------------touch 
        addServer("invoice.touch.itemalreadyincreaseqty", "", False)
        addServer("invoice.touch.quicksellfullscreen", "", False)
        addServer("invoice.touch.check_one_sales_order_per_customer_per_day", "Check One Sales Order Per Customer Per Day", False)
        addServer("invoice.touch.after_customer_select_ask_load_todays_so", "After Customer Select - Ask if should load todays sales order if exists", False)
        addServer("invoice.touch.cash_holding_notice_threshold", "", 0)
        addServer("invoice.touch.logout_on_process", "", False)
        addLocal("invoice.touch.cashup_mode", "", "QUICK") '["FULL", "QUICK"]
        addLocal("invoice.touch.save.after.print_salesorder", "", False)
        addLocal("invoice.touch.receive_payment.after.print_salesorder", "", False)
        addServer("invoice.label.payment.creditcard", "", "Credit Card")
        addServer("invoice.label.payment.debitcard", "", "Debit Card")
        addServer("invoice.label.payment.othercard", "", "Other Card")
        addServer("invoice.label.payment.cheque", "", "Cheque")

        '---------CreditNote
        addLocal("creditnote.show.markupgp", "Show Markup/GP", False)
        addServer("creditnote.report.email.subject", "", "{company} - Credit Note {docno}")
        addServer("creditnote.report.email.body", "", "Please see {company} - Credit Note {docno} attached")
        addLocal("creditnote.report.account.fixedlinecount", "", 0)
        addLocal("invoice.creditnote.report", "", 0) ''either invoice or creditnote format
        addLocal("creditnote.report.cash", "", "invoice")
        addLocal("creditnote.report.account", "", "invoice")
        addServer("creditnote.use_emp_warehouse", "", False)
        addLocal("creditnote.report.cash.printer", "creditnote cash Printer", String.Empty)
        addLocal("creditnote.report.account.printer", "creditnote account Printer", String.Empty)

        addServer("creditenote_lookup.email_selected_compose.record_in_conversation", "", False)
        addServer("creditenote_lookup.email_selected_compose.mark_conversation_complete", "", False)
        addServer("creditenote_lookup.email_selected_compose.texttemplateno", "", 0)
        addServer("creditenote.invoice_max_age", "", 0)

        '---------Stock

        addServer("stock.label.colour", "Stock Colour Label", "Colour")
        addServer("stock.label.model", "Stock Model Label", "Model")

        addServer("stock.allow_negative", "Allow stock quantities to go below Zero(0)", False)
        addServer("stock.tax.sales.allow_any_type", "Allow stock item to have any tax type", False)

        addLocal("stock.labels.default", "Default Label Report", "A4")
        addServer("stock.label.pricelist1", "pricelist label", "Price List 1")
        addServer("stock.label.pricelist2", "pricelist label", "Price List 2")
        addServer("stock.label.pricelist3", "pricelist label", "Price List 3")
        addServer("stock.label.pricelist4", "pricelist label", "Price List 4")
        addServer("stock.label.pricelist5", "pricelist label", "Price List 5")
        addServer("stock.label.pricelist6", "pricelist label", "Price List 6")
        addServer("stock.label.pricelist7", "pricelist label", "Price List 7")
        addServer("stock.label.pricelist8", "pricelist label", "Price List 8")
        addServer("stock.label.pricelist9", "pricelist label", "Price List 9")
        addServer("stock.label.pricelist10", "pricelist label", "Price List 10")
        addServer("stock.label.custom_list1no", "pricelist label", "Custom List 1")
        addServer("stock.label.custom_list2no", "pricelist label", "Custom List 2")
        addServer("stock.label.custom_list3no", "pricelist label", "Custom List 3")
        addServer("stock.label.custom_list4no", "pricelist label", "Custom List 4")
        addServer("stock.label.custom_bool_1", "", "Custom Yes/No 1")
        addServer("stock.label.custom_bool_2", "", "Custom Yes/No 2")
        addServer("stock.label.custom_bool_3", "", "Custom Yes/No 3")
        addServer("stock.label.supplier.rrp", "", "RRP")
        addServer("stock.label.supplier.reference_price", "", "Reference Price")
        addServer("stock.label.persist_labelcount", "", False)

        addServer("stock.bom.strict", "Strict BOM mode - can't change if have soh", False)
        addServer("stock.bom.recipe.use_invoice_warehouse", "Use invoice warehouse for recipe items", False)


        addServer("server.prodrun.approval_required", "", False)
        addServer("server.prodrun.reserve_stock_mode", "", "none") '"none" , "all", "last"

        addServer("stock.adjust.autoprint", "Autoprint stock adjustment on process", False)

        addServer("stock.grv.label_policy", "default label qty on grv: one,arrived,none", "arrived") '"one, arrived, none"
        addServer("stock.serial.strict", "Strict Serial Tracking", True)
        addServer("stock.serial.globalunique", "Serials Unique Accross DB", False)
        addServer("stock.serial.allow_select", "Allow Select Serial", False)
        addServer("stock.import.csv.def_stgroup", "", 0)
        addServer("stock.grv.update_supplier_listprice", "", True)
        addServer("stock.grv.form.itemadd.jumptoexisting", "", True)
        addServer("stock.grv.lot.createbarcodewithqty", "", False)
        addLocal("stock.grv.report", "", 0)
        addLocal("stock.grv.report.autoprint", "", False)
        addLocal("stock.grv.packinglist.report", "", 0)
        addServer("stock.grv.distributecostmethod", "", "VALUE") ' value or electric
        ' 20D registers the deci default "20"; getConfigDecimalAsPercentFraction would read it as
        ' 0.2.
        addServer("stock.grv.warn.costpricediffperc", "", 20D)
        addServer("stock.grv.approval.costpricediffperc.start", "", Decimal.Zero)

        addLocal("stock.rts.report", "", 0)
        addLocal("stock.pricelist.report", "", 0)

        addLocal("stock.extlookup.report", "", 0)
        addServer("stock.extlookup.setmarkup.presets", "", "")
        addServer("stock.extlookup.perc_less_than_10.presets", "", "")


        addLocal("stock.import.csv.settings", "", "") '{}

        addItem("stock.report.serial.custom", ConfigSettingTypes.int, "Custom Serial Number Label", Nothing, False)
        addLocal("stock.report.serial.custom.printer", "Serial Number Label Printer", defaultPrinter)

        addItem("stock.puchaseorder.report.custom", ConfigSettingTypes.int, "Custom Purchase Order", Nothing, False)
        addServer("stock.puchaseorder.label.custom_bool1", "", "Custom Bool 1")
        addServer("stock.puchaseorder.label.custom_bool2", "", "Custom Bool 2")
        addServer("stock.puchaseorder.label.custom_bool3", "", "Custom Bool 3")
        addItem("stock.puchaseorder.rfq.report.custom", ConfigSettingTypes.int, "Custom RFQ", Nothing, False)
        addServer("stock.puchaseorder.approval", "Do purchase orders need approval?", False)
        addServer("stock.puchaseorder.approval.threshold", "", 0D)
        addServer("stock.puchaseorder.internalnote.structured", "", False)
        addServer("stock.puchaseorder.allow_mark_complete_non_partial", "", False)

        addLocal("stock.purchaseorder.approval.alert_approvals_needed", "", False)
        addLocal("stock.purchaseorder.approval.alert_approvals_needed.interval", "", 60)

        addServer("stock.grv.supplier.add_to_item_suppliers", "Add to item suppliers", False)
        addServer("stock.grv.supplier.set_as_preferred", "Set GRN supplier as preferred supplier", False)

        addLocal("stock.grv.close_after_process", "", False)
        addServer("stock.grv.print_before_process", "", True)
        
        addServer("stock.grv.per_line_stock_glaccount", "", False)
        addServer("stock.grv.per_line_stock_glaccount_NSI_only", "", True)


        ' The serializer turns an empty list of objects into text in its own format; that text
        ' becomes the default of stock.pricing.rounding.rules, so a reader deserializing it with
        ' the same serializer gets an empty rule set.
        Dim ts As New ServiceStack.Text.TypeSerializer(Of List(Of Object))
        Dim default_pricing_rules As String = ts.SerializeToString(New List(Of Object))

        'Pricing
        addServer("stock.pricing.rounding.rules", "price rounding rules", default_pricing_rules)
        addServer("stock.pricing.always_use_inclusive", "always use inclusive prices", True)
        addServer("stock.pricing.rounding.roundexcl", "", False)
        addServer("stock.pricing.special.asdiscountperc", "", False)

        addServer("stock.volume_discount.use_each_qty", "", False)

        addServer("stock.pricing.low_stock_level", "", 1)
        ' String defaults pass through TransformValue untouched, so the trailing space in "A " is
        ' part of the registered default.
        addServer("stock.newitem.pricing_method", "", "A ") '"A - Automatic|M - Manual"  
        addServer("stock.newitem.valuationmethod", "", "AVG ") '"AVG - Average Cost(Default)|STD - Standard Cost"  
        addServer("stock.newitem.use_group_pricing", "", True)
        addServer("stock.newitem.sales_wholeqty_only", "", False)
        addServer("stock.newitem.stockgroup", "", ConfigSettingTypes.int, 0)
        addServer("stock.newitem.supplier", "", ConfigSettingTypes.int, 0)
        addServer("stock.newitem.vat.sale", "", ConfigSettingTypes.int, 0)
        addServer("stock.newitem.vat.purchase", "", ConfigSettingTypes.int, 0)
        addServer("stock.newitem.web_backordertype", "", "DEF") '"BO - Back Order|NO - No Back Order|OL - Only Leaf Size|DEF - Defualt to Category Setting "  
        addServer("stock.newitem.use_stockno_as_itemcode", "", False)

        addServer("stock.unit.newitem.pricetype", "", "M") '"A - Automatic|M - Manual"  
        addServer("stock.unit.newitem.inc_or_exc", "", "I")
        addServer("stock.unit.newitem.showoninvoice", "", True)
        addServer("stock.unit.newitem.reorder", "", 0)

        addServer("stock.required.supplierlist", "", False)
        addServer("stock.required.bin", "", False)
        addServer("stock.required.brand_name", "", False)


        addLocal("stock.levels.alert", "", False)
        addLocal("stock.levels.alert.interval", "", 60)
        addLocal("stock.levels.alert.warehouseno", "", 0)

        addServer("stock.levels.fastcalc", "Use fast but less accurate stock level calculation", False)
        addServer("stock.avgcost.fastcalc", "Use fast but less accurate avgcost calculation", False)

        addServer("stock.suggested.update_on_invoice", "Update Suggested On Invoice Process", True)

        addServer("stock.group.new.minimum_markup", "minimum_markup", 10D)
        addServer("stock.group.new.maksimum_markup", "maksimum_markup", 45D)
        addServer("stock.group.new.rmonths", "rmonths", 6)
        addServer("stock.group.new.safety", "safety", 0)
        addServer("stock.changeunitcalcqty", "", False)
        addServer("stock.minmaxlevels.use_suggested", "", True)

        addLocal("stock.lookup.form.mainunitonly", "", True)
        addLocal("stock.lookup.form.instockonly", "", False)

        addItem("stock.warehouse.transfer.report", ConfigSettingTypes.int, "Custom Warehouse Transfer Report", Nothing, False)
        addServer("stock.warehouse.transfer.transit_warehouseno", "In Transit Warehouse", 0)
        addServer("stock.warehouse.transfer.custom_bool1.label", "", "Custom Bool 1")
        addServer("stock.warehouse.transfer.custom_bool2.label", "", "Custom Bool 2")
        addLocal("stock.warehouse.transfer.autoprint", "Auto Print", False)
        addServer("stock.warehouse.transfer.reserve_stock", "Reserve Stock", False)
        addServer("stock.warehouse.transfer.show_combinedsendandreceive", "Show Combined Send And Receive", True)
        addServer("stock.warehouse.transfer.always_allowed_warehouseno1", "", 0)
        addLocal("stock.warehouse.transfer.increase_or_jump_on_add", "", "I")
        addServer("stock.warehouse.transfer.approval", "", False)
        addServer("stock.warehouse.transfer.can_approve_own", "", True)

        '"I"  Increase+Jump, "J" 

        addServer("stock.additemlookup.refreshonopen", "", True)
        addLocal("stock.lookups.default_warehouse_for_levels", "", "E") '{None,"E","CPT",...}

        addServer("stock.nsi.require.cost", "", False)


        addLocal("stock.purchaseplanning.options.prefsupplieronly", "", False)
        addLocal("stock.purchaseplanning.options.filter", "", "all") '{"all","perpage","bysupplier" }
        addLocal("stock.purchaseplanning.options.activestockonly", "", True)
        addLocal("stock.purchaseplanning.options.showdonotusesuppliers", "", False)
        addLocal("stock.purchaseplanning.options.showonlymultiplesuppliers", "", False)
        addLocal("stock.purchaseplanning.options.orderdays", "", 30)
        addLocal("stock.purchaseplanning.options.show_bom_items", "", False)
        addLocal("stock.purchaseplanning.options.show_nsi_items", "", False)

        addServer("stock.purchaseplanning.options.detaillevel", "", "supplier")


        addLocal("stock.revaluation.currency.currencyno", "", 0)

        addLocal("stock.take.report", "", 0)

        addServer("stock.take.create.default.nothing", "", False)
        addServer("stock.nsi.default_to_zerocost", "", False)
        addServer("stock.nsi.restrict_to_quote", "", False)
        addServer("stock.reserve.bom_components", "", False)

        addServer("stock.purchaseorder.allow_discontinued", "Allow Order Discontinued Stock", False)

        addServer("stock.mainform.asksuresave", "", False)

        addServer("stock.checklevels.enabled", "", True)
        addServer("stock.checklevels.hour", "", 20)
        addServer("stock.checklevels.minute", "", 1)
        '------------------------------------------General Ledger-------------------------
        addServer("gl.date.notbefore", "Not post before", New Date(2001, 1, 1))
        addServer("gl.date.notafter", "Not post after", New Date(2050, 1, 1))

        ' Accounts
        addItem("gl.acc.vat.input", ConfigSettingTypes.glacc, "VAT Input Account", "", False)
        addItem("gl.acc.vat.output", ConfigSettingTypes.glacc, "VAT Output Account", "", False)
        addItem("gl.acc.vat.control", ConfigSettingTypes.glacc, "VAT Control Account", "", False)
        addItem("gl.acc.dbcontrol", ConfigSettingTypes.glacc, "Customer Control Account", "", False)
        addItem("gl.acc.receipts", ConfigSettingTypes.glacc, "Receipts Account", "", False)
        addItem("gl.acc.crcontrol", ConfigSettingTypes.glacc, "Supplier Control Account", "", False)
        addItem("gl.acc.sales", ConfigSettingTypes.glacc, "Sales Account", "", False)
        addItem("gl.acc.cos", ConfigSettingTypes.glacc, "Cost of Sales Account", "", False)
        addItem("gl.acc.stock", ConfigSettingTypes.glacc, "Stock Account", "", False)
        addItem("gl.acc.stockadj", ConfigSettingTypes.glacc, "Stock Adjustment Account", "", False)
        addItem("gl.acc.cashcontrol", ConfigSettingTypes.glacc, "Cash Control Account", "", False)
        addItem("gl.acc.bank", ConfigSettingTypes.glacc, "Default Bank Account", "", False)
        addItem("gl.acc.interest", ConfigSettingTypes.glacc, "Customer Interest Account", "", False)
        addItem("gl.acc.tillshortages", ConfigSettingTypes.glacc, "Till shortages Account", "", False)
        addItem("gl.acc.pettycash", ConfigSettingTypes.glacc, "Petty Cash Account", "", False)
        addItem("gl.acc.baddebt", ConfigSettingTypes.glacc, "Bad Debt Account", "", False)
        addItem("gl.acc.profitloss", ConfigSettingTypes.glacc, "Profit/Loss Account", "", False)
        addItem("gl.acc.loyalty", ConfigSettingTypes.glacc, "Loyalty Points", "", False)
        addItem("gl.acc.salary", ConfigSettingTypes.glacc, "Salary Expense Account", "", False)
        addItem("gl.acc.paye", ConfigSettingTypes.glacc, "PAYE Liability Account", "", False)
        addItem("gl.acc.uif", ConfigSettingTypes.glacc, "UIF Liability Account", "", False)
        addItem("gl.acc.supplierdiscount", ConfigSettingTypes.glacc, "Supplier Discount Account", "", False)
        addItem("gl.acc.customerdiscount", ConfigSettingTypes.glacc, "Customer Discount Account", "", False)
        addItem("gl.acc.floatcontrol", ConfigSettingTypes.glacc, "Float Control", "", False)
        addItem("gl.acc.promovoucher", ConfigSettingTypes.glacc, "Promo Voucher", "", False)
        addItem("gl.acc.cashupholding", ConfigSettingTypes.glacc, "cashup holding", "", False)
        addItem("gl.acc.uif.companycontrib", ConfigSettingTypes.glacc, "UIF Expense Account", "", False)
        addItem("gl.acc.sdl.employer.expense", ConfigSettingTypes.glacc, "SDL Expense Account", "", False)
        addItem("gl.acc.sdl.employer.payment", ConfigSettingTypes.glacc, "SDL Payment Account", "", False)
        addItem("gl.acc.salesorder.cancellation_fee", ConfigSettingTypes.glacc, "Sales Order Cancellation Penalty Fee", "", False)

        addServer("gl.cashjournal.approval", "Do cash journals need approval?", False)
        addServer("gl.cashjournal.restrict_accounts", "Restrict GL accounts", True)
        ' Month number read by CurrentFinancialYearBegin; the default 3 makes the financial year
        ' start on day 1 of month 3.
        addServer("gl.finyear.start", "Financial Year Start", 3)
        addServer("gl.bankmanager.automatch", "", True)
        addServer("gl.bankmanager.existing_day_range", "", 7)

        addItem("gl.report.custom.management", ConfigSettingTypes.int, "Custom Management Report", Nothing, False)
        addServer("gl.report.management.show_incomestatement", "", True)
        addServer("gl.report.management.show_balancesheet", "", True)
        addServer("gl.report.management.show_cashflowstatement", "", True)
        addServer("gl.report.management.branch_breakdown", "", True)
        addServer("gl.report.management.projectedtax.show", "", False)
        addServer("gl.report.management.projectedtax.depreciation", "", Decimal.Zero)
        addServer("gl.report.management.projectedtax.finance_charges", "", Decimal.Zero)
        addServer("gl.report.management.projectedtax.other_expenses", "", Decimal.Zero)
        addServer("gl.report.management.projectedtax.other_income", "", Decimal.Zero)

        addServer("gl.za.company_type", "", "company")


        addServer("gl.adjustmentjournal.checkdatesinsequence", "", True)
        '--------Job Card

        '"Jobcard Invoice-----
        addServer("jobcard.rpt.showdetail", "Show Details", True)
        addServer("jobcard.rpt.showprices", "Show Prices", True)
        addServer("jobcard.rpt.showquantity", "Show Quantity", True)
        addServer("jobcard.rpt.condition", "Show Condition", True)
        addServer("jobcard.inv.group", "Group By Stock Group Root", True)
        addServer("jobcard.additem.jumptoaddnew", "after new item jump to add item", False)
        addServer("jobcard.form.show.soh", "Show SOH", False)
        addServer("jobcard.form.refreshlookuponclose", "", True)

        addServer("jobcard.form.refresh_on_save", "", False)

        addItem("jobcard.rpt.invoice.custom", ConfigSettingTypes.int, "Custom Jobcard Invoice", Nothing, True)
        addItem("jobcard.report.label.custom", ConfigSettingTypes.int, "Custom Quote Label", Nothing, False)
        addItem("jobcard.report.custom", ConfigSettingTypes.int, "Custom Quote Label", Nothing, False)
        addItem("jobcard.report.workcard", ConfigSettingTypes.int, "Jobcard Workcard Report", Nothing, False)
        addItem("jobcard.report.proforma", ConfigSettingTypes.int, "Jobcard Workcard Report", Nothing, False)

        addLocal("jobcard.printer.invoice", "Printer", defaultPrinter)
        addLocal("jobcard.printer.label", "Printer", defaultPrinter)
        addLocal("jobcard.printer.report", "Printer", defaultPrinter)
        addLocal("jobcard.printer.workcard", "Printer", defaultPrinter)
        addLocal("jobcard.printer.proforma", "Printer", defaultPrinter)
        addLocal("jobcard.printer.pickinglist", "Printer", defaultPrinter)

        addItem("jobcard.report.pickinglist", ConfigSettingTypes.int, "Jobcard Picking List Report", Nothing, False)

        c = addServer("jobcard.report.email.from", "", "No Show")
        c.isDefaultFromOtherSetting = True
        c.DefaultFromOtherSettingKey = "email.from.default"
        _configuration(c.key) = c

        ' This local setting inherits from another local one: when this machine has no own value,
        ' the value of jobcard.printer.invoice on this machine is returned, and the registered
        ' text "Printer" is only what getDefault reports.
        c = addLocal("jobcard.printer.invoice.cash", "", "Printer")
        c.isDefaultFromOtherSetting = True
        c.DefaultFromOtherSettingKey = "jobcard.printer.invoice"
        _configuration(c.key) = c
        ' Inheritance also works for an int setting: the registered default is "0" from Nothing,
        ' but getConfigStr substitutes the value of jobcard.rpt.invoice.custom when this key has
        ' no own value. A stored "0" counts as an own value and is returned as is.
        c = addItem("jobcard.rpt.invoice.custom.cash", ConfigSettingTypes.int, "Custom Jobcard Invoice Cash", Nothing, True)
        c.isDefaultFromOtherSetting = True
        c.DefaultFromOtherSettingKey = "jobcard.rpt.invoice.custom"
        _configuration(c.key) = c
        addServer("jobcard.report.email.subject", "", "{company} - Job Card {docno}")
        addServer("jobcard.report.email.body", "", "Please see {company} - Job Card {docno} attached")
        addServer("jobcard.rpt.invoice.attachdocimages", "Attach scanned documents to invoice", False)

        'dashboard targets
        addServer("jobcard.markup_target", "", 15D)
        addServer("jobcard.gpmargin_target", "", 15D)

        addServer("jobcard.label.custom_str_1", "custom_str_1", "Custom String 1")
        addServer("jobcard.label.custom_str_2", "custom_str_2", "Custom String 2")
        addServer("jobcard.label.custom_str_3", "custom_str_3", "Custom String 3")
        addServer("jobcard.label.custom_str_4", "custom_str_4", "Custom String 4")
        addServer("jobcard.label.custom_bool_1", "custom_bool_1", "Custom Bool 1")
        addServer("jobcard.label.custom_bool_2", "custom_bool_2", "Custom Bool 2")

        addServer("jobcard.label.main_tech", "", "Main Technician")

        addServer("jobcard.label.labour.minutes_booked", "", "Minutes Booked")
        addServer("jobcard.label.labour.minutes_worked_normal", "", "Minutes Normal")
        addServer("jobcard.labour.is_time", "", True)

        addServer("jobcard.customfields.warnduplicate", "", False)
        addItem("jobcard.internal.glaccountno", ConfigSettingTypes.int, "", 0, False)


        addServer("jobcard.default.type", "Default Type", "A") ' "A" or "F" or "O" or "M" --same as q_doctype
        addLocal("jobcard.itemalreadyincreaseqty", "", False)

        addLocal("jobcard.report.basedtenderednottype", "", False)
        addServer("jobcard.default.template.jobno", "", 0)

        addServer("jobcard.counterreading.required", "counter reading", False)
        addServer("jobcard.customer.equipment.required", "", False)

        addServer("jobcard.lastservicedate.update", "", False)
        addServer("jobcard.lastcounter.update", "", False)

        addServer("jobcard.signature.required", "", False)

        addServer("jobcard.due_date.required", "", False)

        addLocal("jobcard.labour.lookup.datefilterkind", "", "in") 'enquirydate
        addLocal("jobcard.detail.lookup.datefilterkind", "", "in") 'enquirydate
        addLocal("jobcard.main.lookup.datefilterkind", "", "in") 'enquirydate

        addServer("jobcard.reserve_stock", "", True)

        addServer("jobcard.internalnote.structured", "", False)

        addServer("jobcard.stock.use_regionalwarehouse_ifnolocalstock", "", False)

        addServer("jobcard.default.statusno", "", 0)

        addServer("jobcard.type.use_invoice_allow", "", True)
        addServer("jobcard.type.cash.allow", "", True)
        addServer("jobcard.type.onaccount.allow", "", True)
        addServer("jobcard.type.internal.allow", "", True)

        addServer("jobcard.minimum_depositperc", "", Decimal.Zero)
        addServer("jobcard.onsave.show_warnings", "", True)

        ''---------------EFT
        addServer("eft.source", "amounts from age Analysis or recur invoices", "age") ''age or recur
        addServer("eft.netcash.username", "Netcash username", "")
        addServer("eft.netcash.password", "Netcash password", "")
        addServer("eft.netcash.pin", "Netcash pin", "")
        addServer("eft.acb.usercode", "", "0000")
        addServer("eft.acb.nominated.account_name", "", "MyCompanyName")
        addServer("eft.acb.nominated.account_number", "", "0123")
        addServer("eft.acb.nominated.branchcode", "", "555")
        addServer("eft.acb.companyshortname", "", "MYCO")
        addServer("eft.acb.servicetype", "", "TWO DAY")

        '-----------------------------QUOTE
        addServer("quote.report.message", "message on quote report", "Change this message at Quote Settings")
        addLocal("quote.report", "Report:slip,a4", "a4")
        addServer("quote.label.custom_str_1", "custom_str_1", "custom_str_1")
        addServer("quote.label.custom_str_2", "custom_str_2", "custom_str_2")
        addServer("quote.additem.jumptoaddnew", "after new item jump to add item", False)
        addServer("quote.form.show.soh", "Show SOH", False)

        addItem("quote.report.label.custom", ConfigSettingTypes.int, "Custom Quote Label", Nothing, False)
        addItem("quote.report.custom", ConfigSettingTypes.int, "Custom Quote Report", Nothing, False)
        addItem("quote.report.custom.perbranch", ConfigSettingTypes.str, "Custom Quote Report Per Branch", "{}", False)
        addItem("quote.report.workcard", ConfigSettingTypes.int, "Jobcard Workcard Report", Nothing, False)
        addItem("quote.report.pickinglist", ConfigSettingTypes.int, "Jobcard Workcard Report", Nothing, False)

        c = addServer("quote.report.email.from", "", "No Show")
        c.isDefaultFromOtherSetting = True
        c.DefaultFromOtherSettingKey = "email.from.default"
        _configuration(c.key) = c
        addServer("quote.report.email.subject", "", "{company} - Quote {docno}")
        addServer("quote.report.email.body", "", "Please see {company} - Quote {docno} attached")

        ' Chained inheritance: with no own value this reads quote.report.email.from, which in turn
        ' falls back to email.from.default, each step being a recursive getConfigStr call.
        c = addServer("quote.proforma.report.email.from", "", "No Show")
        c.isDefaultFromOtherSetting = True
        c.DefaultFromOtherSettingKey = "quote.report.email.from"
        _configuration(c.key) = c
        addServer("quote.proforma.report.email.subject", "", "{company} - Pro Forma Invoice {docno}")
        addServer("quote.proforma.report.email.body", "", "Please see {company} - Pro Forma Invoice {docno} attached")

        addServer("quote.default.estimate", "", False)

        addServer("quote.report.email.attachimages", "Attach Images", True)

        addLocal("quote.alert.olderthanx", "", 0)
        addServer("quote.form.customers.showinactive", "", True)

        addLocal("quote.form.costprice.allowchange", "", False)

        addServer("quote.costprice.method", "", "PRICING") ' "PRICING" or "COST"

        addServer("quote.expired.block", "", False)
        addServer("quote.expires.afterxdays", "", 30)  'settingsplus.default.quote.expire_days

        addServer("quote.expired.allowtransferpricesunchanged", "", False)
        addServer("quote.internalnote.structured", "", False)
        addServer("quote.reset_prices_on_customer_change", "Reset prices when change customer", False)
        addLocal("quote.after_print.newquote", "", False)
        addServer("quote.itemalreadyincreaseqty", "", False)

        ''------------------------Sales Order

        addLocal("salesorder.report", "Report:slip,a4", "a4")
        addServer("salesorder.report.message.a4", "Message printed at bottom of report", "") 'fromqcode
        c = addServer("salesorder.report.email.from", "", "No Show")
        c.isDefaultFromOtherSetting = True
        c.DefaultFromOtherSettingKey = "email.from.default"
        _configuration(c.key) = c
        addServer("salesorder.report.email.subject", "", "{company} - Sales Order {docno}")
        addServer("salesorder.report.email.body", "", "Please see {company} - Sales Order {docno} attached")
        addItem("salesorder.report.custom", ConfigSettingTypes.int, "Custom Sales Order Report", Nothing, False)
        addItem("salesorder.report.custom.pickingslip", ConfigSettingTypes.int, "Custom Sales Order Report", Nothing, False)
        addLocal("salesorder.report.pickingslip.filter_lefttopack", "", False)
        addLocal("salesorder.report.pickingslip.copycount", "", 1)
        addLocal("salesorder.report.printer", "Report Printer", defaultPrinter) 'FromQcode
        addLocal("salesorder.pickingslip.printer", "Report Printer", defaultPrinter) 'FromQcode

        addServer("salesorder.stock.allocation.mode", "", "oldest")
        addServer("salesorder.stock.allocation.onlydepositpaid", "", False)


        addServer("salesorder.stock.allocation.afterinvoice", "", False)
        addServer("salesorder.stock.allocation.perlocation", "", "G")

        addServer("salesorder.onorder.allocation.perlocation", "", "G")

        addServer("salesorder.packing.warehouse", "Packing Warehouse", 0)
        addServer("salesorder.packing.required", "", False)

        addServer("salesorder.stockallocationmode", "", "A")
        addServer("salesorder.allocation.auto_allocate_free_onhand", "", True)

        addServer("salesorder.stock.allocation.alloc_oldest_and_automove", "", False)
        addServer("salesorder.stock.allocation.alloc_oldest_and_automove.holding_whno", "", 0)

        addServer("salesorder.onorder.allocation.enabled", "", False)
        addServer("salesorder.additem.jumptoaddnew", "after new item jump to add item", False)
        addServer("salesorder.form.customers.showinactive", "", True)
        addServer("salesorder.signature.required", "", False)

        addLocal("salesorder.alert.olderthanx", "", 0)

        addServer("salesorder.label.status1", "Status 1", "Status 1")
        addServer("salesorder.label.status2", "Status 2", "Status 2")

        addServer("salesorder.purchase_order.add_customer_name_to_note", "", False)

        addLocal("salesorder.orderprepticket.enable", "", False)
        addLocal("salesorder.orderprepticket.report", "", 0)
        addLocal("salesorder.orderprepticket.printer1", "", "")
        addLocal("salesorder.orderprepticket.printer2", "", "")
        addLocal("salesorder.orderprepticket.printer3", "", "")

        addServer("salesorder.newdefault.status1no", "", 0)
        addServer("salesorder.line.allow_below_cost", "Allow selling item below cost", False)

        addServer("salesorder.layby.initialdepostperc", "", Decimal.Zero)
        addServer("salesorder.followup.x_days", "", 7)

        addServer("salesorder.internalnote.structured", "", False)
        addLocal("salesorder.lookup.datefilterkind", "", "orderdate")

        addServer("salesorder.ETA.required", "", False)
        addServer("salesorder.customer_orderno.required", "", False)
        addServer("salesorder.check_customer_creditlimit", "", False) '"none|warn|stop"
        addServer("salesorder.prevent_save_invalid", "", False)
        addServer("salesorder.prevent_save_required_missing", "", True)
        addServer("salesorder.default.eta_after_x_days", "", 0) 'start from today - 0 = blank
        addServer("salesorder.lock_prices_after_partial_invoice", "", True) 'or false (friendly)

        addServer("salesorder.reset_prices_on_customer_change", "Reset prices when change customer", False)
        addServer("salesorder.itemalreadyincreaseqty", "", False)

        '-------------------------------------integration
        'pinnacle
        addServer("integrate.pinnacle.supplierno", "", 0)
        addServer("integrate.pinnacle.stgroupno", "", 0)
        addServer("integrate.pinnacle.mark_web", "", True)
        addServer("integrate.pinnacle.only_with_info", "", True)
        addServer("integrate.pinnacle.username", "", "username")
        addServer("integrate.pinnacle.password", "", "")
        addServer("integrate.pinnacle.get_since_x_months", "", 1)
        addServer("integrate.pinnacle.url", "", "")
        addServer("integrate.pinnacle.import_images", "Import Images", False)

        addServer("integrate.it4profit.username", "it4profit username", "")
        addServer("integrate.it4profit.password", "it4profit password", "")
        addServer("integrate.it4profit.supplierno", "supplier", 0)
        addServer("integrate.it4profit.rootstgroupno", "root stgroup", 0)
        addServer("integrate.it4profit.catalog_url", "catalog url", "")
        addServer("integrate.it4profit.price_url", "root stgroup", "")

        addServer("webshop.url", "webshop URL", "")
        addServer("webshop.securitytoken", "webshop security token", "")

        addServer("integrate.bigcommerce.shipping_stockno", "shipping_stockno", 0)
        addServer("integrate.bigcommerce.shopurl", "bigcommerce shop url", "")
        addServer("integrate.bigcommerce.username", "bigcommerce username", "")
        addServer("integrate.bigcommerce.password", "bigcommerce password", "")
        addServer("integrate.bigcommerce.apitoken", "bigcommerce api token", "")


        addServer("integrate.prestashop.apikey", "prestashop api key", "")
        addServer("integrate.prestashop.shipping_stockno", "shipping_stockno", 0)
        addServer("integrate.prestashop.discount.stockno", "Discount Item", 0)
        addServer("integrate.prestashop.autosync", "", False)
        ' Explicit datetime type: the Date default goes through the Object overload as text, is
        ' re-parsed in TransformValue and stored by datetime2string with its time of day;
        ' getConfigDatetime reads it back.
        addServer("integrate.prestashop.lastsync", "", ConfigSettingTypes.datetime, New Date(2000, 12, 31, 15, 1, 3))
        addServer("integrate.prestashop.syncinterval", "", ConfigSettingTypes.int, 60)
        addServer("integrate.prestashop.docleanup", "", False)
        addServer("integrate.prestashop.increase_creditlimit", "", False)
        addServer("integrate.prestashop.customer.default.rep", "", 0)
        addServer("integrate.prestashop.customer.default.status2", "", 0)
        addServer("integrate.prestashop.autosync.type", "", "F") 'p, f, t
        ' A plain bool setting; getConfigBool can bypass the cache with UseCache False, which
        ' reloads the table so the current row is read rather than the copy cached at the last
        ' bulk load.
        addServer("integrate.prestashop.sync.busy", "Is Sync Busy", False)
        addServer("integrate.prestashop.sync.busy.where", "Is Sync Busy - WHERE", "")
        addServer("integrate.prestashop.extended_feature_value", "", False)
        addServer("integrate.prestashop.stocklevels.use_uncommited", "", True)
        addServer("integrate.prestashop.stocklevels.add_supplier_soh", "", False)
        addServer("integrate.prestashop.stocklevels.reduce_by_perc", "", 0)
        addServer("integrate.prestashop.order.start", "", 0)
        addServer("integrate.prestashop.order.branch", "Order Branch", 0)
        addServer("integrate.prestashop.order.override_customer_rep", "", True)
        addServer("integrate.prestashop.category.coverimage.enable", "", True)
        addServer("integrate.prestashop.product.tags.enable", "", False)
        addServer("integrate.prestashop.product.custom_bool_123_as_tags", "", False)

        addServer("integrate.prestashop.stats.verifyserverside.last", "", ConfigSettingTypes.datetime, New Date(2000, 12, 31, 15, 1, 3))
        addServer("integrate.prestashop.stats.retrycount", "", ConfigSettingTypes.int, 0)

        addServer("integrate.prestashop.product.fixup_html_description", "", True)

        addServer("integrate.tarsus.supplierno", "supplier", 0)
        addServer("integrate.tarsus.stgroupno", "stgroup", 0)
        addServer("integrate.tarsus.apikey", "", "")
        addServer("integrate.tarsus.autosync_enabled", "", False)
        addServer("integrate.tarsus.autosync_last", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"

        addServer("integrate.syntech.supplierno", "supplier", 0)
        addServer("integrate.syntech.stgroupno", "stgroup", 0)
        addServer("integrate.syntech.userrp", "", False)
        addServer("integrate.syntech.markdiscontinued", "", False)
        addServer("integrate.syntech.feed_url", "", "")

        addServer("integrate.scoop.supplierno", "supplier", 0)
        addServer("integrate.scoop.stgroupno", "stgroup", 0)
        addServer("integrate.scoop.userrp", "", False)
        addServer("integrate.scoop.markdiscontinued", "", False)

        addServer("integrate.scoop.autosync_enabled", "", False)
        addServer("integrate.scoop.autosync_last", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"

        addServer("integrate.esquire.supplierno", "supplier", 0)
        addServer("integrate.esquire.stgroupno", "stgroup", 0)
        addServer("integrate.esquire.username", "", "")
        addServer("integrate.esquire.password", "", "")

        addServer("integrate.esquire.autosync_enabled", "", False)
        addServer("integrate.esquire.autosync_last", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"

        addServer("integrate.zenriren.storecode", "companycode", "SI")
        addServer("integrate.zenriren.ftp.username", "FTP Username", "")
        addServer("integrate.zenriren.ftp.password", "FTP password", "")
        addServer("integrate.zenriren.ftp.host", "SFTP host", "")
        addServer("integrate.zenriren.ftp.port", "SFTP port", 22)
        ' Date.Today is evaluated when the constructor runs, so this default is the date the
        ' object was built and differs from one run to the next.
        addServer("integrate.zenriren.startdate", "startdate", Date.Today)
        addServer("integrate.zenriren.autosync", "", False)
        addServer("integrate.zenriren.lastsync", "", ConfigSettingTypes.datetime, New Date(2000, 12, 31, 15, 1, 3))

        addServer("integrate.nordenor.startdate", "startdate", Date.Today)
        addServer("integrate.nordenor.sqcompanyname", "sqcompanyname", "")
        addServer("integrate.nordenor.sqbranchname", "sqbranchname", "")
        addServer("integrate.nordenor.sqbranchcode", "sqbranchcode", "")
        addServer("integrate.nordenor.sqbranchemail", "sqbranchemail", "")
        addServer("integrate.nordenor.branchno", "", 0)
        addServer("integrate.nordenor.autosync", "", False)
        addServer("integrate.nordenor.lastsync", "", ConfigSettingTypes.datetime, New Date(2000, 12, 31, 15, 1, 3))
        addServer("integrate.nordenor.autosyncstarttime", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 10, 0, 0))


        addServer("integrate.dunlopzone.startdate", "Start Date", Date.Today)
        addServer("integrate.dunlopzone.dealercode", "Dealer Code", "")
        addServer("integrate.dunlopzone.branchno", "", 0)
        addServer("integrate.dunlopzone.supplierno", "", 0)
        addServer("integrate.dunlopzone.autosync", "", False)
        addServer("integrate.dunlopzone.lastsync", "", ConfigSettingTypes.datetime, New Date(2000, 12, 31, 15, 1, 3))

        addServer("integrate.amesys.enabled", "", False)
        addServer("integrate.amesys.transactionnostart", "", 0)
        addServer("integrate.amesys.database.path", "", "")
        addServer("integrate.amesys.database.password", "", "")


        addServer("integrate.amethyst.method", "", "accessdb") 'or xml xmltcp
        addServer("integrate.amethyst.xmltcp.ip", "", "127.0.0.1")
        addServer("integrate.amethyst.xmltcp.port", "", 49101)

        addServer("integrate.masterfuel.enabled", "", False)
        addServer("integrate.masterfuel.mysql.host", "", "127.0.0.1")
        addServer("integrate.masterfuel.mysql.port", "", 3306)
        addServer("integrate.masterfuel.mysql.username", "", "")
        addServer("integrate.masterfuel.mysql.password", "", "")


        addServer("integrate.mustek.supplierno", "supplier", 0)
        addServer("integrate.mustek.stgroupno", "stgroup", 0)
        addServer("integrate.mustek.apitoken", "API Token", "")
        addServer("integrate.mustek.import_images", "Import Images", True)
        addServer("integrate.mustek.mark_missing_discontinued", "Mark Missing Discontinued", True)
        addServer("integrate.mustek.autosync_enabled", "", False)
        addServer("integrate.mustek.autosync_last", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"


        addServer("integrate.frontosa.supplierno", "supplier", 0)
        addServer("integrate.frontosa.stgroupno", "stgroup", 0)
        addServer("integrate.frontosa.accesstoken", "Access Token", "")
        addServer("integrate.frontosa.branch", "Branch", "cpt")
        addServer("integrate.frontosa.autosync_enabled", "", False)
        addServer("integrate.frontosa.autosync_last", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"

        addServer("integrate.rectron.supplierno", "supplier", 0)
        addServer("integrate.rectron.stgroupno", "stgroup", 0)
        addServer("integrate.rectron.accountno", "accountno", "")
        addServer("integrate.rectron.datafeedurl.xml", "", "")
        addServer("integrate.rectron.userid", "", "")
        addServer("integrate.rectron.autosync_enabled", "", False)
        addServer("integrate.rectron.autosync_last", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"


        addServer("integrate.amrod.supplierno", "supplier", 0)
        addServer("integrate.amrod.stgroupno", "stgroup", 0)
        addServer("integrate.amrod.accountno", "accountno", "")

        addServer("integrate.kevro.supplierno", "supplier", 0)
        addServer("integrate.kevro.stgroupno", "stgroup", 0)
        addServer("integrate.kevro.username", "", "")
        addServer("integrate.kevro.password", "", "")
        addServer("integrate.kevro.entityname", "", "")
        addServer("integrate.kevro.entityid", "", 0)
        addServer("integrate.kevro.token", "", "")

        addServer("integrate.BlueLabelAeon.enabled", "", False)
        addServer("integrate.BlueLabelAeon.IPAddress", "", "")
        addServer("integrate.BlueLabelAeon.IPPort", "", 0)
        addServer("integrate.BlueLabelAeon.DeviceID", "", "")
        addServer("integrate.BlueLabelAeon.DeviceSerial", "", "")
        addServer("integrate.BlueLabelAeon.UserPin", "", "")
        addServer("integrate.BlueLabelAeon.serviceitem", "", 0)


        addServer("integrate.BlueLabelAeon.electricity.enabled", "", False)
        addServer("integrate.BlueLabelAeon.electricity.serviceitem", "", 0)

        addServer("integrate.freshdesk.api_key", "API Key", "")
        addServer("integrate.freshdesk.domain", "Domain", "")

        addServer("integrate.freshdesk.newticket.type", "Type", "")
        addServer("integrate.freshdesk.newticket.subject", "Subject Template", "Order #{order_number} - Ref {order_ref} - {customer_name}")
        addServer("integrate.freshdesk.newticket.tag", "", "SALESORDER")

        ' bigint setting: the Integer 0 becomes "0", and getConfigBigInt reads it with
        ' Long.TryParse, so stored values beyond the Integer range still parse.
        addServer("integrate.freshdesk.newticket.group", "Group", ConfigSettingTypes.bigint, 0)

        addServer("integrate.freshdesk.newticket.group.name", "Group Name", "")
        addServer("integrate.freshdesk.newticket.web_order", "", False)
        addServer("integrate.freshdesk.newticket.order_reference", "Order Reference", "")

        addServer("integrate.freshdesk.salesorder.update", "", False)
        addServer("integrate.dearinventory.account_id", "", "")
        addServer("integrate.dearinventory.application_key", "", "")
        addServer("integrate.dearinventory.supplierno", "", 0)

        addServer("integrate.dearinventory.autosync", "", False)
        addServer("integrate.dearinventory.lastupdate", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"

        addServer("integrate.parrot.supplierno", "supplier", 0)
        addServer("integrate.parrot.stgroupno", "stgroup", 0)
        addServer("integrate.parrot.datafeedurl.xml", "", "")

        addServer("integrate.lightspeed.refreshtoken", "refreshtoken", "")

        addServer("integrate.lightspeed.supplierno", "supplier", 0)
        addServer("integrate.lightspeed.autosync", "", False)
        addServer("integrate.lightspeed.lastupdate", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"

        addServer("integrate.astrum.supplierno", "supplier", 0)
        addServer("integrate.astrum.stgroupno", "stgroup", 0)
        addServer("integrate.astrum.datafeedurl.xml", "", "https://astrum.co.za/wp-content/uploads/woo-feed/custom/xml/astrum_products.xml") 'datafeedurl.xml


        addServer("integrate.axiz.supplierno", "supplier", 0)
        addServer("integrate.axiz.stgroupno", "stgroup", 0)
        addServer("integrate.axiz.password", "", "")

        addServer("integrate.axiz.autosync_enabled", "", False)
        addServer("integrate.axiz.autosync_last", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"

        addServer("integrate.cssi.supplierno", "supplier", 0)
        addServer("integrate.cssi.stgroupno", "stgroup", 0)
        addServer("integrate.cssi.apikey", "", "")
        addServer("integrate.cssi.autosync_enabled", "", False)
        addServer("integrate.cssi.autosync_last", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 1, 2, 3)) '<date|datetime|timespan"

        addServer("integrate.brainware.supplierno", "supplier", 0)
        addServer("integrate.brainware.stgroupno", "stgroup", 0)
        addServer("integrate.brainware.username", "", "")
        addServer("integrate.brainware.password", "", "")

        addServer("integrate.MSD.supplierno", "supplier", 0)
        addServer("integrate.MSD.stgroupno", "stgroup", 0)


        ''''transactionjunction
        addLocal("transactionjunction.terminalid", "", "ABC")
        addServer("transactionjunction.merchantid", "", "ABC")
        addLocal("transactionjunction.host", "", "127.0.0.1")
        addLocal("transactionjunction.port", "", 80)
        addLocal("transactionjunction.timeout_seconds", "", 60)
        addLocal("transactionjunction.is_https", "", False)


        ''''-------tax settings
        addServer("tax.system", "Tax System", 1) '<1=VAT or 0=NoTax>
        addServer("tax.vat.registered", "tax.vat.registered", True)

        addServer("health.fix.onceoff.crrekondescr_import", "", False)
        '----------Supplier
        addServer("health.fix.onceoff.FixGRVGlentries6OctTo13Oct", "", False)

        addServer("supplier.recon.strict", "Strict Supplier Recon Mode", True)

        addServer("supplier.advicenote.showinvoices", "", False)

        addLocal("supplier.report.label.custom", "", 0)
        addLocal("supplier.report.transactionstatement.custom", "", 0)
        addLocal("supplier.report.invoicepayadvisenote.custom", "", 0)
        addLocal("supplier.report.advicenote.custom", "", 0)

        addServer("supplier.label.businessform", "", "Business Form")
        addServer("supplier.label.group", "", "Industry")
        addServer("supplier.label.custom_bool_1", "", "Custom Bool 1")
        addServer("supplier.label.custom_bool_2", "", "Custom Bool 2")
        addServer("supplier.label.custom_bool_3", "", "Custom Bool 3")
        addServer("supplier.label.custom_bool_4", "", "Custom Bool 4")

        'flagged for daily recalc
        addServer("flag.stocklevelrecalc", "", False)
        addServer("brisavex.publish.apikey", "", "")
        addServer("brisavex.publish.pricelist.pricelistno", "", 1)
        addServer("brisavex.publish.pricelist.pricelevel", "", "10")
        addServer("brisavex.publish.pricelist.pricelevel.rrp", "", "10") 'Why does this default to price level 10???
        addServer("brisavex.publish.pricelist.pricelevel.reference", "", "10") 'Why does this default to price level 10???

        addServer("brisavex.publish.pricelist.stocklevels", "", True)
        addServer("brisavex.publish.pricelist.stocklevels.warehouse", "Stock Level Warehouse", 0)
        addServer("brisavex.subscribe.pricelist.rootstgroupno", "", 0)
        addServer("brisavex.subscribe.pricelist.override_status", "", True)
        addServer("brisavex.subscribe.pricelist.mark_missing_as_discontinued", "", True)
        addServer("brisavex.subscribe.pricelist.delete_notransaction_discontinued_items", "", True)
        addServer("brisavex.subscribe.pricelist.replace_descriptions", "", False)
        addServer("brisavex.subscribe.pricelist.replace_stgroup", "", False)
        addServer("brisavex.subscribe.pricelist.images.import", "", True)
        addServer("brisavex.subscribe.pricelist.use_RRP", "", False)
        addServer("brisavex.subscribe.pricelist.replace_primarysupplier_listprice", "", False)
        addServer("brisavex.subscribe.pricelist.update_only", "", False)
        addServer("brisavex.share.stocklevels", "", False)

        addServer("brisavex.autosync", "", False)
        addServer("brisavex.autosync.lastsync", "", ConfigSettingTypes.datetime, New Date(2000, 12, 31, 15, 1, 3))
        addServer("brisavex.autosync.syncinterval", "", ConfigSettingTypes.int, 60)
        addServer("brisavex.autosync.type", "", ConfigSettingTypes.str, "full") '"p, f, t",

        addServer("brisavex.share.stocklevels.warehouse", "Stock Level Warehouse", 0)
        addServer("brisavex.share.stocklevels.web_items", "Export Stock Levels For Web Items", False)
        addServer("brisavex.share.stocklevels.detailed", "Export Detailed Stock Levels", False)
        addServer("brisavex.share.salesdata", "", False)
        addServer("brisavex.share.salesdata.hq", "", False)


        addServer("integrate.woocommerce.service_stockno", "service item to use for shipping", 0)
        addServer("integrate.woocommerce.import_as_cash", "", True)
        addServer("integrate.woocommerce.import_zeropriceitems", "", True)


        addServer("point-s.purchasereport.excluded_suppliers", "", "")
        '------employee
        addItem("employee.payslip.custom", ConfigSettingTypes.int, "", 0, False)
        addLocal("employee.payslip.printer", "Printer", defaultPrinter)
        addServer("employee.label.custom_bool1", "", "Custom Tick 1")
        addServer("employee.label.custom_bool2", "", "Custom Tick 2")
        addServer("employee.label.custom_bool3", "", "Custom Tick 3")

        addServer("employee.label.custom_date1", "", "Custom Date 1")
        addServer("employee.label.custom_date2", "", "Custom Date 2")
        addServer("employee.label.custom_date3", "", "Custom Date 3")

        addServer("employee.label.custom_int1", "", "Custom Number 1")
        addServer("employee.label.custom_int2", "", "Custom Number 2")
        addServer("employee.label.custom_int3", "", "Custom Number 3")

        addServer("employee.label.custom_str1", "", "Custom Text 1")
        addServer("employee.label.custom_str2", "", "Custom Text 2")
        addServer("employee.label.custom_str3", "", "Custom Text 3")

        addServer("employee.payslip.label.custom_str1", "", "Custom Text 1")
        addServer("employee.payslip.label.custom_str2", "", "Custom Text 2")
        addServer("employee.payslip.label.custom_str3", "", "Custom Text 3")

        addServer("employee.payslip.label.custom_int1", "", "Custom Number 1")
        addServer("employee.payslip.label.custom_int2", "", "Custom Number 2")
        addServer("employee.payslip.label.custom_int3", "", "Custom Number 3")
        addServer("employee.payslip.label.custom_int4", "", "Custom Number 4")
        addServer("employee.payslip.sdl.enabled", "", False)

        'time clock
        addServer("employee.timeclock.night_hours_start", "", 18)
        addServer("employee.timeclock.allow_password_login", "", True)
        addServer("employee.timeclock.night_hours_enabled", "", False)
        addServer("employee.timeclock.overtime_hours_enabled", "", False)
        addServer("employee.timeclock.invoice.process.require_clockin", "", False)
        addServer("employee.timeclock.auto_clockout.enabled", "", False)
        addServer("employee.timeclock.auto_clockout.time", "", "23:59")
        addServer("employee.timeclock.clockout.after_tillcashup_processtoholding", "", False)

        'home calendar
        addServer("calendar.workhours.begin", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 8, 0, 0))
        addServer("calendar.workhours.end", "", ConfigSettingTypes.datetime, New Date(2000, 1, 1, 17, 0, 0))


        ' The TimeSpan overload hands on "00:15:00", and TransformValue stores the tick count 15 ×
        ' 60 × 10,000,000 = 9,000,000,000, which getConfigTimeSpan turns back into fifteen
        ' minutes.
        addServer("calendar.defaultreminder.time", "", New TimeSpan(0, 15, 0))
        addServer("calendar.defaultreminder.employee.send.sms", "", False)
        addServer("calendar.defaultreminder.employee.send.email", "", False)
        addServer("calendar.defaultreminder.customer.send.sms", "", False)
        addServer("calendar.defaultreminder.customer.send.email", "", False)

        addServer("calendar.timezone", "", 140)

        addLocal("calendar.default.grouping", "", 1)
        addLocal("calendar.default.view", "", 2)
        addLocal("calendar.default.showworkhours", "", True)
        addLocal("calendar.default.showweekend", "", False)

        'Michelin
        addServer("integrations.michelin.salesreport.wholesale.dbstatus2", "", 0)
        addServer("integrations.michelin.salesreport.lastsend", "", ConfigSettingTypes.datetime, New Date(2000, 12, 31, 15, 1, 3))
        addServer("integrations.michelin.salesreport.autosend", "", False)
        addServer("integrations.michelin.customerreport.lastsend", "", ConfigSettingTypes.datetime, New Date(2000, 12, 31, 15, 1, 3))
        addServer("integrations.michelin.customerreport.autosend", "", False)

        '-----------whats app
        addServer("integrations.whatsapp.defaultcountrydialingcode", "Default Country Dialing Code", "27")
    End Sub



    ''' <summary>
    ''' Day 1 of the starting month two financial years back: 24 months before
    ''' CurrentFinancialYearBegin.
    ''' </summary>
    Public ReadOnly Property PreviousN2FinancialYearBegin As Date
        Get
            Return CurrentFinancialYearBegin.AddMonths(-24)
        End Get
    End Property

    ''' <summary>
    ''' Like the other End properties, AddMonths(11) lands on day 1 of that year's last month, not
    ''' on its final day.
    ''' </summary>
    Public ReadOnly Property PreviousN2FinancialYearEnd As Date
        Get
            Return PreviousN2FinancialYearBegin.AddMonths(11)
        End Get
    End Property

    ''' <summary>
    ''' Day 1 of the starting month one financial year back.
    ''' </summary>
    Public ReadOnly Property PreviousFinancialYearBegin As Date
        Get
            Return CurrentFinancialYearBegin.AddMonths(-12)
        End Get
    End Property

    Public ReadOnly Property PreviousFinancialYearEnd As Date
        Get
            Return PreviousFinancialYearBegin.AddMonths(11)
        End Get
    End Property

    ''' <summary>
    ''' Reads gl.finyear.start as a month number. With a start month of 3: if today falls in month 1
    ''' or 2, the comparison fails and the result is day 1 of month 3 last year; from month 3 to
    ''' month 12 it is day 1 of month 3 this year. Text that is not an integer reads as 0, which
    ''' passes the comparison every month, and DateSerial then rolls month 0 back to December of the
    ''' previous year.
    ''' </summary>
    Public ReadOnly Property CurrentFinancialYearBegin As Date
        Get
            Dim startMonth As Integer
            startMonth = getConfigInt("gl.finyear.start")
            If System.DateTime.Today.Month >= startMonth Then
                'current month same or larger than yearstartmonth then use this year and startmonth
                Return DateSerial(System.DateTime.Today.Year, startMonth, 1)
            Else
                'else it is last year
                Return DateSerial(System.DateTime.Today.Year - 1, startMonth, 1)
            End If
        End Get
    End Property

    ''' <summary>
    ''' With a start month of 3, the begin is day 1 of month 3 and AddMonths(11) gives day 1 of
    ''' month 2 of the next year, the first day of the year's last month; a range meant to cover the
    ''' whole year has to run to that month's end.
    ''' </summary>
    Public ReadOnly Property CurrentFinancialYearEnd As Date
        Get
            Return CurrentFinancialYearBegin.AddMonths(11)
        End Get
    End Property

    ''' <summary>
    ''' Stored in C_CONFIG, so it reads the same on every machine; the setter's Integer is converted
    ''' to text, then checked by TransformValue as an int.
    ''' </summary>
    Public Property Branch_Default_No As Integer
        Get
            Return getConfigInt("branch.default")
        End Get
        Set(value As Integer)
            setConfig("branch.default", value)
        End Set
    End Property

    ''' <summary>
    ''' Per-machine counterpart kept in the CSettings store rather than the table.
    ''' </summary>
    Public Property Branch_Default_Local_No As Integer
        Get
            Return getConfigInt("branch.default.local")
        End Get
        Set(value As Integer)
            setConfig("branch.default.local", value)
        End Set
    End Property


    ''' <summary>
    ''' The getter reads through getConfigInt, so a missing or non-numeric value gives 0. The setter
    ''' takes the glacc path in setConfig, which deletes the row and inserts a new one only for a
    ''' non-zero account, so assigning 0 leaves no row and reads fall back to the default "0".
    ''' </summary>
    Public Property GL_Sales As Integer
        Get
            Return getConfigInt("gl.acc.sales")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.sales", value)
        End Set
    End Property

    Public Property GL_CostOfSales As Integer
        Get
            Return getConfigInt("gl.acc.cos")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.cos", value)
        End Set
    End Property

    Public Property GL_Stock As Integer
        Get
            Return getConfigInt("gl.acc.stock")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.stock", value)
        End Set
    End Property

    Public Property GL_Stock_Adjustment As Integer
        Get
            Return getConfigInt("gl.acc.stockadj")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.stockadj", value)
        End Set
    End Property

    ''' <summary>
    ''' The Date is turned into text with the current culture and TransformValue parses it back with
    ''' Date.TryParse in that same culture before date2string rewrites it.
    ''' </summary>
    Public Property GL_NotPost_Before As Date
        Get
            Return getConfigDate("gl.date.notbefore")
        End Get
        Set(value As Date)
            setConfig("gl.date.notbefore", value)
        End Set
    End Property

    ''' <summary>
    ''' Stored the same way as GL_Sales; the registered description "Customer Control Account" is
    ''' what CheckIfIsValidGlAccount names in its error when this account does not exist.
    ''' </summary>
    Public Property GL_Debtor_Control As Integer
        Get
            Return getConfigInt("gl.acc.dbcontrol")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.dbcontrol", value)
        End Set
    End Property

    Public Property GL_Creditor_Control As Integer
        Get
            Return getConfigInt("gl.acc.crcontrol")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.crcontrol", value)
        End Set
    End Property

    Public Property GL_Cash_Control As Integer
        Get
            Return getConfigInt("gl.acc.cashcontrol")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.cashcontrol", value)
        End Set
    End Property

    Public Property GL_VAT_Input As Integer
        Get
            Return getConfigInt("gl.acc.vat.input")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.vat.input", value)
        End Set
    End Property

    Public Property GL_VAT_Control As Integer
        Get
            Return getConfigInt("gl.acc.vat.control")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.vat.control", value)
        End Set
    End Property

    Public Property GL_VAT_Output As Integer
        Get
            Return getConfigInt("gl.acc.vat.output")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.vat.output", value)
        End Set
    End Property

    Public Property GL_Bank As Integer
        Get
            Return getConfigInt("gl.acc.bank")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.bank", value)
        End Set
    End Property

    Public Property GL_SupplierDiscount As Integer
        Get
            Return getConfigInt("gl.acc.supplierdiscount")
        End Get
        Set(value As Integer)
            setConfig("gl.acc.supplierdiscount", value)
        End Set
    End Property

    ''' <summary>
    ''' Passes UseCache True explicitly, the same as the default. A database with no row reads the
    ''' registered "A", while one set up through SetNewDatabaseDefaults reads "E".
    ''' </summary>
    Public Property SalesOrderStockAllocationMode As String
        Get
            Return getConfigStr("salesorder.stockallocationmode", True)
        End Get
        Set(value As String)
            setConfig("salesorder.stockallocationmode", value)
        End Set
    End Property

    ''' <summary>
    ''' Read through getConfigBool: stored text that Boolean.TryParse rejects falls back to the
    ''' registered default "False" rather than raising.
    ''' </summary>
    Public Property StockReserveBomComponents As Boolean
        Get
            Return getConfigBool("stock.reserve.bom_components", True)
        End Get
        Set(value As Boolean)
            setConfig("stock.reserve.bom_components", value)
        End Set
    End Property

    ''' <summary>
    ''' Databases set up through SetNewDatabaseDefaults read False here, while a database with no
    ''' row reads the registered default True.
    ''' </summary>
    Public Property AllowZeroCostPrice As Boolean
        Get
            Return getConfigBool("invoice.allow_zero_cost", True)
        End Get
        Set(value As Boolean)
            setConfig("invoice.allow_zero_cost", value)
        End Set
    End Property

    ''' <summary>
    ''' Same split as AllowZeroCostPrice: registered True, written False by SetNewDatabaseDefaults.
    ''' </summary>
    Public Property AllowBelowStockGroupMinMarkup As Boolean
        Get
            Return getConfigBool("invoice.line.allow_below_stockgroup_min_markup", True)
        End Get
        Set(value As Boolean)
            setConfig("invoice.line.allow_below_stockgroup_min_markup", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when d lies inside the allowed range and a message otherwise. Both bounds
    ''' are inclusive, since only strictly later or strictly earlier dates fail, and d goes through
    ''' dateonly before comparing. If the stored range is inverted so that d fails both checks, the
    ''' "before" message wins because it is assigned last.
    ''' </summary>
    Public Function isValidPostDate(d As Date) As String
        d = dateonly(d)
        Dim fd As Date = GL_NotPost_Before
        Dim td As Date = GL_NotPost_After
        Dim errmsg As String = Nothing
        If d > td Then
            errmsg = "Not allowed to post after this date: " & td.ToShortDateString
            errmsg &= vbNewLine & "You can change the not post after date under Ledger -> Options"
        End If
        If d < fd Then
            errmsg = "Not allowed to post before this date: " & fd.ToShortDateString
            errmsg &= vbNewLine & "You can change the date under Ledger -> Options"
        End If
        Return errmsg
    End Function


    ''' <summary>
    ''' Read through getConfigDate, which on a FormatException from string2date falls back to the
    ''' registered default and writes that default back to the table.
    ''' </summary>
    Public Property GL_NotPost_After As Date
        Get
            Return getConfigDate("gl.date.notafter")
        End Get
        Set(value As Date)
            setConfig("gl.date.notafter", value)
        End Set
    End Property

    Public Property Stock_Allow_Negative As Boolean
        Get
            Return getConfigBool("stock.allow_negative", True)
        End Get
        Set(value As Boolean)
            setConfig("stock.allow_negative", value)
        End Set
    End Property

    Public Property Stock_Serial_GlobalUnique As Boolean
        Get
            Return getConfigBool("stock.serial.globalunique", True)
        End Get
        Set(value As Boolean)
            setConfig("stock.serial.globalunique", value)
        End Set
    End Property

    Public Property Stock_Serial_Strict As Boolean
        Get
            Return getConfigBool("stock.serial.strict", True)
        End Get
        Set(value As Boolean)
            setConfig("stock.serial.strict", value)
        End Set
    End Property


    ''' <summary>
    ''' Read-only; with no row the registered default 1 is returned, while non-integer text gives 0
    ''' through getConfigInt rather than the default.
    ''' </summary>
    Public ReadOnly Property Tax_System As Integer
        Get
            Return getConfigInt("tax.system")
        End Get
    End Property


    ''' <summary>
    ''' Builds the entry, normalizes the default through TransformValue with the entry's type, and
    ''' stores it, replacing any earlier entry under the same key. An empty or Nothing default
    ''' becomes "0" for int, glacc, deci and bigint; for datum and datetime it fails Date.TryParse
    ''' and throws, as does an int default such as "x". Returns a copy of the stored structure.
    ''' </summary>
    Private Function addItem(key As String, type As ConfigSettingTypes, description As String, defaultvalue As String, local As Boolean) As ConfigSetting
        Dim cfg As New ConfigSetting With {.key = key, .type = type, .description = description, .local = local, .isDefaultFromOtherSetting = False}
        cfg.defaultvalue = TransformValue(cfg, defaultvalue)
        _configuration(key) = cfg
        Return cfg
    End Function

    ''' <summary>
    ''' The String overloads return the entry so the constructor can set its inheritance fields and
    ''' write it back; the other overloads discard it.
    ''' </summary>
    Private Function addLocal(key As String, description As String, defaultvalue As String) As ConfigSetting
        Return addItem(key, ConfigSettingTypes.str, description, defaultvalue, True)
    End Function

    ''' <summary>
    ''' The Boolean default reaches addItem's String parameter as "True" or "False", which is
    ''' exactly the text Boolean.TryParse accepts later.
    ''' </summary>
    Private Sub addLocal(key As String, description As String, defaultvalue As Boolean)
        addItem(key, ConfigSettingTypes.bool, description, defaultvalue, True)
    End Sub

    Private Sub addLocal(key As String, description As String, defaultvalue As Integer)
        addItem(key, ConfigSettingTypes.int, description, defaultvalue, True)
    End Sub

    Private Sub addLocal(key As String, description As String, defaultvalue As Decimal)
        addItem(key, ConfigSettingTypes.deci, description, defaultvalue, True)
    End Sub

    Private Sub addServer(key As String, description As String, defaultvalue As Boolean)
        addItem(key, ConfigSettingTypes.bool, description, defaultvalue, False)
    End Sub

    Private Sub addServer(key As String, description As String, defaultvalue As Integer)
        addItem(key, ConfigSettingTypes.int, description, defaultvalue, False)
    End Sub

    Private Sub addServer(key As String, description As String, defaultvalue As Decimal)
        addItem(key, ConfigSettingTypes.deci, description, defaultvalue, False)
    End Sub


    Private Function addServer(key As String, description As String, defaultvalue As String) As ConfigSetting
        Return addItem(key, ConfigSettingTypes.str, description, defaultvalue, False)
    End Function

    ''' <summary>
    ''' The Date is converted to text implicitly and re-parsed in TransformValue with Date.TryParse;
    ''' both conversions follow the current culture.
    ''' </summary>
    Private Sub addServer(key As String, description As String, defaultvalue As Date)
        addItem(key, ConfigSettingTypes.datum, description, defaultvalue, False)
    End Sub

    ''' <summary>
    ''' Lets the caller choose the type directly; the Object default is converted to text for
    ''' addItem, so a Date for a datetime setting and an Integer for a bigint both arrive as text,
    ''' and a missing default arrives as Nothing.
    ''' </summary>
    Private Sub addServer(key As String, description As String, type As ConfigSettingTypes, Optional defaultvalue As Object = Nothing)
        addItem(key, type, description, defaultvalue, False)
    End Sub

    ''' <summary>
    ''' Throws KeyNotFoundException for an unregistered key.
    ''' </summary>
    Public Function getDescription(key As String) As String
        Return _configuration(key).description
    End Function

    ''' <summary>
    ''' ConcurrentDictionary.Keys returns a snapshot of the registered keys at the moment of the
    ''' call.
    ''' </summary>
    Public Function getKeys() As ICollection(Of String)
        Return _configuration.Keys
    End Function

    ''' <summary>
    ''' Stores the registered default as an explicit value through setConfig. timespan defaults are
    ''' held as tick counts, but setConfig runs TransformValue, which expects TimeSpan text, so the
    ''' ticks are first turned back into that form: 9000000000 becomes "00:15:00" and is converted
    ''' back to the same ticks on the way in.
    ''' </summary>
    Public Sub ResetToDefault(key As String)
        Dim defaultvalue = getDefault(key)
        If _configuration(key).type = ConfigSettingTypes.timespan Then
            defaultvalue = New TimeSpan(Long.Parse(defaultvalue)).ToString
        End If
        setConfig(key, defaultvalue)
    End Sub

    ''' <summary>
    ''' Returns the registered default text, not the inherited value that getConfigStr substitutes
    ''' for inheriting settings.
    ''' </summary>
    Public Function getDefault(key As String) As String
        Return _configuration(key).defaultvalue
    End Function

    ''' <summary>
    ''' Returns a copy of the structure, so changing it does not alter the registry.
    ''' </summary>
    Public Function getConfigSetting(key As String) As ConfigSetting
        Return _configuration(key)
    End Function

    ''' <summary>
    ''' Returns the value boxed in the type that matches the setting: String for str, Date for datum
    ''' and datetime, Integer for int and glacc, Decimal, Boolean, TimeSpan or Long. An unknown key
    ''' shows a message box naming the key, then the KeyNotFoundException is thrown again, so
    ''' callers still receive it.
    ''' </summary>
    Public Function getConfig(key As String) As Object
        Dim cs As ConfigSetting
        Try
            cs = _configuration(key)
        Catch ex As Collections.Generic.KeyNotFoundException
            MsgBox("Key: " & key & vbCrLf & " Does not exist in SmartConfig", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "Config")
            Throw ex
        End Try

        If cs.type = ConfigSettingTypes.str Then
            Return getConfigStr(key)
        ElseIf cs.type = ConfigSettingTypes.datum Then
            Return getConfigDate(key)
        ElseIf cs.type = ConfigSettingTypes.datetime Then
            Return getConfigDatetime(key)
        ElseIf cs.type = ConfigSettingTypes.int Or cs.type = ConfigSettingTypes.glacc Then
            Return getConfigInt(key)
        ElseIf cs.type = ConfigSettingTypes.deci Then
            Return getConfigDecimal(key)
        ElseIf cs.type = ConfigSettingTypes.bool Then
            Return getConfigBool(key)
        ElseIf cs.type = ConfigSettingTypes.timespan Then
            Return getConfigTimeSpan(key)
        ElseIf cs.type = ConfigSettingTypes.bigint Then
            Return getConfigBigInt(key)
        End If


        ' Every member of ConfigSettingTypes is handled above, so this line runs only for a type
        ' value outside the enum.
        Return getConfigStr(key)
    End Function

    ''' <summary>
    ''' Reads the text through getConfigStr and parses it with string2date. If that raises
    ''' FormatException, the registered default is parsed instead and written back with setConfig,
    ''' so the unreadable stored value is replaced and later reads succeed; other exceptions pass
    ''' through.
    ''' </summary>
    Public Function getConfigDate(key As String) As Date

        Dim cs = (_configuration(key))
        Dim cv = getConfigStr(key)
        Dim dv As Date
        Try
            dv = string2date(cv)
        Catch ex As FormatException
            dv = string2date(cs.defaultvalue)
            setConfig(key, cs.defaultvalue)
        End Try
        Return dv
    End Function
    ''' <summary>
    ''' Same recovery as getConfigDate using string2datetime; UseCache False forces a reload of the
    ''' table before parsing.
    ''' </summary>
    Public Function getConfigDatetime(key As String, Optional UseCache As Boolean = True) As Date

        Dim cs = (_configuration(key))
        Dim cv = getConfigStr(key, UseCache)
        Dim dv As Date
        Try
            dv = string2datetime(cv)
        Catch ex As FormatException
            dv = string2datetime(cs.defaultvalue)
            setConfig(key, cs.defaultvalue)
        End Try
        Return dv
    End Function

    ''' <summary>
    ''' The stored text is a tick count; anything Long.TryParse rejects yields a zero TimeSpan
    ''' rather than the registered default, and nothing is written back. "9000000000" gives fifteen
    ''' minutes.
    ''' </summary>
    Public Function getConfigTimeSpan(key As String) As TimeSpan
        Dim cs = (_configuration(key))
        Dim cv = getConfigStr(key)
        Dim dv As Long
        If Long.TryParse(cv, dv) Then
            Return New TimeSpan(dv)
        Else
            Return New TimeSpan(0)
        End If
    End Function

    ''' <summary>
    ''' Any text Integer.TryParse rejects, including "12.5" and values beyond the Integer range,
    ''' returns 0, not the registered default; "007" returns 7.
    ''' </summary>
    Public Function getConfigInt(key As String) As Integer
        Dim nv As Integer
        Dim val = getConfigStr(key)
        If Integer.TryParse(val, nv) Then
            Return nv
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Same rule with Long: non-numeric text gives 0.
    ''' </summary>
    Public Function getConfigBigInt(key As String) As Long
        Dim nv As Long
        Dim val = getConfigStr(key)
        If Long.TryParse(val, nv) Then
            Return nv
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Divides the stored decimal by 100: a stored 15 returns 0.15, a missing value uses the
    ''' default, and unparseable text gives 0.
    ''' </summary>
    Public Function getConfigDecimalAsPercentFraction(key As String) As Decimal
        Return (getConfigDecimal(key)) / 100D
    End Function

    ''' <summary>
    ''' Decimal.TryParse follows the current culture, so stored text with a different decimal
    ''' separator is rejected and reads as 0.
    ''' </summary>
    Public Function getConfigDecimal(key As String) As Decimal
        Dim nv As Decimal
        Dim val = getConfigStr(key)
        If Decimal.TryParse(val, nv) Then
            Return nv
        Else
            Return Decimal.Zero
        End If
    End Function

    ''' <summary>
    ''' Boolean.TryParse accepts "True" or "False" in any letter case; anything else, such as "yes"
    ''' or "1", falls back to parsing the registered default, and Boolean.Parse throws
    ''' FormatException if that default is not Boolean text either. UseCache False forces a reload
    ''' from the table.
    ''' </summary>
    Public Function getConfigBool(key As String, Optional UseCache As Boolean = True) As Boolean
        Dim bv As Boolean
        Dim val = getConfigStr(key, UseCache)
        If Boolean.TryParse(val, bv) Then
            Return bv
        Else
            Return Boolean.Parse(_configuration(key).defaultvalue)
        End If
    End Function

    ''' <summary>
    ''' This loads every row of C_CONFIG in one query and fills the cache for every server setting.
    ''' It then returns the value for okey. A setting with no row, or an empty value, gets its
    ''' registered default from _configuration, except an inheriting setting, which keeps an empty
    ''' value. Inherited defaults are not resolved here.
    ''' </summary>
    Private Function _BulkLoadFromDB(okey As String) As String
        Dim key As String
        Dim textResult As String = ""
        Dim ddx = newMelreDorContext()
        ' One query fetches every row of the table; the loops below match rows to registered
        ' settings in memory, so rows whose key is not registered are ignored.
        Dim ds = ddx.getSQLvalues("SELECT CKEY,CVALUE FROM C_CONFIG")

        Dim retval As String = Nothing
        For Each c As ConfigSetting In _configuration.Values
            textResult = Nothing
            ' The row loop does not stop at the first match, so when the table holds several rows
            ' for one key the last one returned wins.
            For Each row In ds
                key = row("ckey")
                If c.key = key Then
                    textResult = row("cvalue")
                End If
            Next
            If IsDBNull(textResult) Then
                textResult = If(c.isDefaultFromOtherSetting, "", c.defaultvalue)
            End If
            If String.IsNullOrEmpty(textResult) Then
                textResult = If(c.isDefaultFromOtherSetting, "", c.defaultvalue)
            End If
            ' Local settings are matched against the table too, but only server settings go into
            ' the cache.
            If Not c.local Then
                _cache.SetC(c.key, textResult)
            End If

            ' okey is expected to be registered; if no entry matches, the method returns Nothing
            ' and getConfigStr replaces that with the default.
            If c.key = okey Then
                retval = textResult
            End If
        Next
        Return retval

    End Function

    ''' <summary>
    ''' The central read path under every typed getter. Server settings come from the cache only
    ''' when UseCache is True, test mode is off and the key is cached; otherwise the whole table is
    ''' reloaded. Local settings are read from CSettings on each call. A missing or empty result
    ''' falls back to the default, which for inheriting settings is the parent's current value.
    ''' </summary>
    Public Function getConfigStr(key As String, Optional UseCache As Boolean = True) As String

        Dim cs = (_configuration(key))
        ' cs is a copy of the structure, so this substitution lasts only for this call and leaves
        ' the registry's default unchanged; a parent that itself inherits is resolved by the same
        ' recursion.
        If cs.isDefaultFromOtherSetting Then
            cs.defaultvalue = getConfigStr(cs.DefaultFromOtherSettingKey)
        End If

        Dim fromcache As Boolean
        Dim isincache As Boolean
        Dim textResult As String = ""
        fromcache = False
        isincache = False
        If cs.local Then
            fromcache = False
        ElseIf _testmode Then
            fromcache = False
        ElseIf UseCache Then
            ' One earlier bulk load is enough for a cache hit on any server key, since that load
            ' caches every server setting, inheriting ones with empty text.
            isincache = _cache.Contains(key)
            fromcache = isincache
        End If

        If fromcache Then
            textResult = _cache.getC(key)
        Else
            If cs.local Then
                SyncLock _lock
                    ' CSettings gets the effective default as its fallback, so a machine with no
                    ' stored value receives the registered or inherited default.
                    textResult = xmlsettings.GetSetting("smartplus_" & _app.DatabaseName, "smart", cs.key, cs.defaultvalue)
                End SyncLock
            Else
                SyncLock _lock

                    ' A cache miss on one server key reloads all of them; the lock makes
                    ' concurrent misses run their reloads one after another.
                    textResult = _BulkLoadFromDB(cs.key)
                End SyncLock

            End If
            If IsDBNull(textResult) Then
                textResult = cs.defaultvalue
            End If
            If String.IsNullOrEmpty(textResult) Then
                textResult = cs.defaultvalue
            End If
            ' For the key just loaded, this stores the final text, including any default
            ' substituted above, over what the bulk load cached for it.
            If Not cs.local Then
                _cache.SetC(key, textResult)
            End If
        End If

        '#safety 
        If IsDBNull(textResult) Then
            textResult = cs.defaultvalue
        End If
        If String.IsNullOrEmpty(textResult) Then
            textResult = cs.defaultvalue
        End If
        Return textResult

    End Function

    ''' <summary>
    ''' Validates value against the setting's type and returns the text to store. int, glacc, deci
    ''' and bigint turn empty into "0" and otherwise only check the text, keeping it as given, so
    ''' "007" is stored as "007" and read back as 7. datum and datetime are parsed and rewritten by
    ''' date2string or datetime2string; timespan becomes ticks, so "00:15:00" becomes "9000000000";
    ''' str and bool pass through unchanged. Invalid input raises an exception, which stops
    ''' setConfig before anything is written.
    ''' </summary>
    Private Function TransformValue(c As SmartConfig.ConfigSetting, value As String) As String
        If c.type = ConfigSettingTypes.int Or c.type = ConfigSettingTypes.glacc Then 'Integer
            If String.IsNullOrEmpty(value) Then
                ' Assigning the Integer 0 to the String parameter gives the text "0", which the
                ' check below accepts.
                value = 0
            End If
            Dim tmp As Integer
            If Integer.TryParse(value, tmp) = False Then
                Throw New System.Exception("Not Valid Integer Value")
            End If

        ElseIf c.type = ConfigSettingTypes.deci Then   'Decimal
            If String.IsNullOrEmpty(value) Then
                value = Decimal.Zero
            End If
            Dim tmp As Decimal
            If Decimal.TryParse(value, tmp) = False Then
                Throw New System.Exception("Not Valid Decimal Value")
            End If

        ElseIf c.type = ConfigSettingTypes.datum Then
            Dim dvalue As Date
            If Date.TryParse(value, dvalue) = False Then
                Throw New System.Exception("Not Valid Date Value")
            End If
            value = date2string(dvalue)
        ElseIf c.type = ConfigSettingTypes.datetime Then
            Dim dvalue As Date
            If Date.TryParse(value, dvalue) = False Then
                Throw New System.Exception("Not Valid Date Time Value")
            End If
            value = datetime2string(dvalue)
        ElseIf c.type = ConfigSettingTypes.timespan Then
            ' TimeSpan.Parse raises on text it cannot read, so unreadable duration input fails
            ' like the other types.
            value = TimeSpan.Parse(value).Ticks.ToString
        ElseIf c.type = ConfigSettingTypes.bigint Then
            If String.IsNullOrEmpty(value) Then
                value = 0
            End If
            Dim tmp As Long
            If Long.TryParse(value, tmp) = False Then
                Throw New System.Exception("Not Valid BigInt Value")
            End If
        End If

        Return value
    End Function


    ''' <summary>
    ''' Opens a new context for each call; the overload taking a context lets a caller reuse one
    ''' across several writes.
    ''' </summary>
    Public Sub setConfig(key As String, value As String)
        Dim ddx As AppCore.BasicDBData = newMelreDorContext()
        setConfig(ddx, key, value)
    End Sub

    ''' <summary>
    ''' Under the lock: truncate, look up the entry (unknown keys throw), normalize with
    ''' TransformValue, persist, then update the cache. Local values go to CSettings; a server value
    ''' replaces its row by deleting every row for the key and inserting one, so duplicate rows for
    ''' the key are cleared too. In test mode nothing is persisted, but server values still reach
    ''' the cache.
    ''' </summary>
    Public Sub setConfig(ddx As AppCore.BasicDBData, key As String, value As String)
        SyncLock _lock
            ' Truncation comes before validation, so an overlong value is cut to its first 4000
            ' characters and only then checked.
            value = Left(value, 4000)
            Dim c As ConfigSetting = _configuration(key)
            value = TransformValue(c, value)

            If Not _testmode Then
                If c.local Then
                    xmlsettings.SaveSetting("smartplus_" & _app.DatabaseName, "smart", c.key, value)
                Else
                    ddx.runSQL("DELETE FROM C_CONFIG WHERE CKEY=@key", New With {.key = c.key, .value = value})
                    ' For glacc the account number goes into both CVALUE and glaccno. A value of 0
                    ' inserts nothing, so after the delete the key has no row and reads fall back
                    ' to the registered default, which is "0" for these settings.
                    If c.type = ConfigSettingTypes.glacc Then
                        Dim nv As Integer = Integer.Parse(value)
                        If nv <> 0 Then
                            ddx.runSQL("INSERT INTO C_CONFIG (CKEY,CVALUE,glaccno) VALUES (@key,@value,@value)", New With {.key = c.key, .value = value})
                        End If
                    Else
                        ddx.runSQL("INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES (@key,@value)", New With {.key = c.key, .value = value})
                    End If

                End If
            End If

            ' The cache receives the normalized text, the same text the table holds, so cache
            ' reads agree with a later reload; for a glacc 0 the cache holds "0" and a reload
            ' yields the default "0".
            If Not c.local Then
                _cache.SetC(c.key, value)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Scans every glacc setting, reads its current value through getConfigInt and the cache, and
    ''' returns True at the first match with accountno. Because unset accounts read as 0, asking
    ''' about account 0 returns True whenever any glacc setting is unset.
    ''' </summary>
    Public Function CheckIsGLAccountUsed(accountno As Integer) As Boolean
        For Each kvp In _configuration
            If kvp.Value.type = ConfigSettingTypes.glacc Then
                If accountno = getConfigInt(kvp.Key) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Opens a new context and delegates to the overload below.
    ''' </summary>
    Public Sub CheckIfIsValidGlAccount(key As String)
        Dim ddx = newMelreDorContext()
        CheckIfIsValidGlAccount(ddx, key)
    End Sub

    ''' <summary>
    ''' Reads the account number outside the lock, then checks under the lock that a glaccount row
    ''' with that accountno exists; if not, it raises InvalidException beginning with the setting's
    ''' description, such as "Customer Control Account is either empty or ...". An unset account
    ''' reads as 0 and is checked as account 0.
    ''' </summary>
    Public Sub CheckIfIsValidGlAccount(ddx As BasicDBData, key As String)
        Dim c As ConfigSetting = _configuration(key)
        Dim nv As Integer = getConfigInt(key)

        SyncLock _lock
            If Not ddx.Exists("glaccount", "accountno", nv) Then
                Throw New Exceptions.InvalidException(c.description & " is either empty or points to non existing gl account")
            End If

        End SyncLock

    End Sub


    ''' <summary>
    ''' Same existence check as CheckIfIsValidGlAccount but returns False instead of throwing, using
    ''' its own new context.
    ''' </summary>
    Public Function IsValidGlAccount(key As String) As Boolean
        Dim c As ConfigSetting = _configuration(key)
        Dim nv As Integer = getConfigInt(key)

        SyncLock _lock
            Dim dx = newMelreDorContext()
            If dx.Exists("glaccount", "accountno", nv) Then
                Return True
            End If
            Return False
        End SyncLock
    End Function
    ''' <summary>
    ''' Checks the setting's integer value against groupno in stgroups; a value that is not an
    ''' integer is checked as 0.
    ''' </summary>
    Public Function IsValidStockGroup(key As String) As Boolean
        Dim c As ConfigSetting = _configuration(key)
        Dim nv As Integer = getConfigInt(key)

        SyncLock _lock
            Dim dx = newMelreDorContext()
            If dx.Exists("stgroups", "groupno", nv) Then
                Return True
            End If
            Return False
        End SyncLock
    End Function

    ''' <summary>
    ''' The constructor's TimeSpan default for calendar.defaultreminder.time resolves to this
    ''' overload; its ToString form is the text that TimeSpan.Parse in TransformValue reads and
    ''' turns into ticks.
    ''' </summary>
    Private Sub addServer(key As String, description As String, defaultvalue As System.TimeSpan)
        addItem(key, ConfigSettingTypes.timespan, description, defaultvalue.ToString, False)
    End Sub
End Class
