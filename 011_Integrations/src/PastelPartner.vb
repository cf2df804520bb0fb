' Imports a Pastel Partner company into a melredor database through the Pastel SDK, using a set of
' per-area handler modules chosen by the option flags. Run checks the data path and opens a cached
' SDK instance, then builds the handler list and runs each handler in order. After that it
' processes the imported GL, customer and supplier journals and gives every handler a
' post-processing pass. Each handler receives this object as its Importer, which exposes the
' object registry and the Pastel-to-local ID mapping. Progress strings go into queues that a
' background thread merges and raises as StatusChange on the captured synchronization context,
' where Completed and Exception are also raised.
Imports PasSDK
Imports melredor
Imports System.Reflection
Imports System.Threading

Public Class PastelPartner

    Public Event Exception(ex As Exception)
    Public Event Completed()
    ''' <summary>
    ''' Run adds one entry here for each GL, customer or supplier journal that fails validation and
    ''' is skipped.
    ''' </summary>
    Public Notices As New List(Of String)
    Public Exceptions As New List(Of Exception)

    Public Property DataPath As String = ""

    ''' <summary>
    ''' Rebuilt by Setup on each run; list order is the order used in both the Run and PostProcess
    ''' passes.
    ''' </summary>
    Private moduleHandlers As New List(Of PastelPartnerBase)

    ''' <summary>
    ''' Set to the handler currently executing so the status thread can drain that handler's own
    ''' queue; Nothing outside the handler loops.
    ''' </summary>
    Private runningModule As PastelPartnerBase

    Public syncContext As System.Threading.SynchronizationContext

    ''' <summary>
    ''' Captures the caller's context, so construct the object on the UI thread. With no current
    ''' context, a plain SynchronizationContext is used, whose Send runs the delegate synchronously
    ''' on the calling thread.
    ''' </summary>
    Public Sub setUISyncContext()
        syncContext = System.Threading.SynchronizationContext.Current
        If syncContext Is Nothing Then
            syncContext = New System.Threading.SynchronizationContext()
        End If
    End Sub

    Public Event StatusChange(status As String)
    Private _statusthread As Threading.Thread
    ''' <summary>
    ''' The loop keeps going while the run is in the Running state or queued messages remain. Each
    ''' pass drains both queues down to their last message and raises one "importer:module" string.
    ''' For example, queued "Creating..." with module text "Loading" gives "Creating...:Loading".
    ''' When nothing changed, the pass sleeps 100 ms instead.
    ''' </summary>
    Private Sub StartStatusEventThread()
        _statusthread = New Threading.Thread(Sub()
                                                 Dim current As String = ""
                                                 Dim currentmodule As String = ""
                                                 Dim next_status As String = ""
                                                 While State = States.Running Or StatusStack.Count > 0
                                                     Dim changed As Boolean = False
                                                     While StatusStack.TryDequeue(next_status)
                                                         changed = True
                                                         current = next_status
                                                     End While

                                                     If runningModule IsNot Nothing Then
                                                         While runningModule.StatusStack.TryDequeue(next_status)
                                                             changed = True
                                                             currentmodule = next_status
                                                         End While
                                                     Else
                                                         currentmodule = ""
                                                         changed = True
                                                     End If

                                                     If changed Then
                                                         Dim s = current & ":" & currentmodule
                                                         ' Send blocks this thread until the handlers of
                                                         ' StatusChange return on the captured context.
                                                         syncContext.Send(Sub()
                                                                              RaiseEvent StatusChange(s)
                                                                          End Sub, Nothing)
                                                     Else
                                                         System.Threading.Thread.Sleep(100)
                                                     End If

                                                 End While
                                             End Sub)
        _statusthread.Name = "PastelPartnerStatusEvent"
        _statusthread.Start()
    End Sub

    ''' <summary>
    ''' Waits at most one minute for the status thread to drain and exit; callers set State away
    ''' from Running first so the loop can end.
    ''' </summary>
    Private Sub StopStatusEventThread()
        If (_statusthread IsNot Nothing) Then
            _statusthread.Join(New TimeSpan(0, 1, 0))
        End If
    End Sub

    ''' <summary>
    ''' Setup reads these flags to decide which handlers to add; Run also reads
    ''' option_CustomerDetail to decide on customer auto-allocation.
    ''' </summary>
    Public Property option_GL As Boolean = False
    Public Property option_GLBalances As Boolean = False
    Public Property option_GLDetail As Boolean = False 'save transactions from request date

    Public Property option_Supplier As Boolean = False
    Public Property option_SupplierBalances As Boolean = False
    Public Property option_SupplierDetail As Boolean = False 'save transactions from request date

    Public Property option_Customer As Boolean = False
    Public Property option_CustomerBalances As Boolean = False
    Public Property option_CustomerDetail As Boolean = False 'save transactions from request date

    Public Property option_Stock As Boolean = False
    Public Property option_StockBalances As Boolean = False

    Public Property option_Invoice As Boolean = False

    Public Property option_CreditNote As Boolean = False

    Public Property option_SalesOrder As Boolean = False
    Public Property option_GRV As Boolean = False

    Public Property option_RTS As Boolean = False

    Public Property option_Quotes As Boolean = False

    ''' <summary>
    ''' Running keeps the status thread alive; RunAsync sets Cancelled on failure and Run sets
    ''' Completed at the end.
    ''' </summary>
    Private Enum States
        NotRun
        Running
        Cancelled
        Completed
    End Enum
    Private State As States = States.NotRun

    Private _sdk As PastelPartnerSDK = Nothing

    Public _cancelsource As New CancellationTokenSource

    Public Sub New()
        setUISyncContext()
    End Sub

    ''' <summary>
    ''' User, tax and branch handlers are always added. Stock adds the stock group handler before
    ''' the stock handler. Any of the three detail flags adds a single transaction handler, and any
    ''' document flag adds the document handler followed by its detail handler.
    ''' </summary>
    Public Sub Setup()
        moduleHandlers.Clear()

        moduleHandlers.Add(New PastelPartnerUser)
        moduleHandlers.Add(New PastelPartnerTax)
        moduleHandlers.Add(New PastelPartnerBranch)
        If option_GL Then
            moduleHandlers.Add(New PastelPartnerGLAccount)
        End If
        If option_Customer Then
            moduleHandlers.Add(New PastelPartnerCustomer)
        End If
        If option_Supplier Then
            moduleHandlers.Add(New PastelPartnerSupplier)
        End If
        If option_Stock Then
            moduleHandlers.Add(New PastelPartnerStockGroup)
            moduleHandlers.Add(New PastelPartnerStock)
        End If
        If option_GLDetail Or option_SupplierDetail Or option_CustomerDetail Then
            moduleHandlers.Add(New PastelPartnerTransaction)
        End If

        If option_Invoice Or option_CreditNote Or option_GRV Or option_RTS Or option_Quotes Or option_SalesOrder Then
            moduleHandlers.Add(New PastelPartnerDocument)
            moduleHandlers.Add(New PastelPartnerDocumentDetail)
        End If

    End Sub

    ''' <summary>
    ''' Fails fast on a missing directory, then creates the SDK through GetSDK. The created instance
    ''' is cached, so Run's later GetSDK call reuses it.
    ''' </summary>
    Public Sub Check()

        If System.IO.Directory.Exists(DataPath) = False Then
            Throw New PastelPartnerException(String.Format("Directory({0}) does not exist", DataPath))
        End If

        GetSDK()

    End Sub
    ''' <summary>
    ''' An empty or "0" SetDataPath result counts as success. A result beginning with the
    ''' version-check error is reported as an invalid data directory, and any other code is thrown
    ''' as a plain Exception carrying that text.
    ''' </summary>
    Public Function GetNewSDKInstance() As PastelPartnerSDK
        Try
            Dim clsid = New Guid("F4477C72-9446-4526-B949-54DCE2E09DFA")
            Dim sdk As PastelPartnerSDK
            sdk = New PastelPartnerSDK
            'PARTNER INITIALISATION
            sdk.SetLicense("<LICENSE_SERIAL>", "<LICENSE_AUTH_CODE>")
            'SET DATA PATH
            Dim dataPathReturnCode As String = sdk.SetDataPath(DataPath)
            If (String.IsNullOrEmpty(dataPathReturnCode)) Then
            ElseIf (dataPathReturnCode <> "0") Then
                If dataPathReturnCode.StartsWith("99|An error occurred while checking the version") Then
                    Throw New PastelPartnerException("Not A Valid Pastel Partner Data Directory")
                Else
                    Throw New Exception(dataPathReturnCode)
                End If
            End If

            ' Probe read through GetNearest: a Nothing result is treated as the SDK not being
            ' ready.
            Dim dummy As String = sdk.GetNearest("ACCPRMGL", 0, New String(ChrW(0), 20))
            If dummy Is Nothing Then
                Throw New PastelPartnerException("SDK NOT READY")
            End If
            Return sdk
        Catch ex As System.Runtime.InteropServices.COMException
            Throw New PastelPartnerException("Pastel Partner SDK Not Installed")
        Catch ex As InvalidCastException
            Throw New PastelPartnerException("Pastel Partner SDK Not Installed")
        End Try

    End Function

    Public ReadOnly Property CancelToken As CancellationToken
        Get
            Return _cancelsource.Token
        End Get
    End Property

    ''' <summary>
    ''' Lazily creates one SDK instance per importer and returns the same instance afterwards.
    ''' </summary>
    Public Function GetSDK() As PastelPartnerSDK

        If _sdk Is Nothing = False Then
            Return _sdk
        End If

        _sdk = GetNewSDKInstance()

        Return _sdk
    End Function

    ''' <summary>
    ''' Only requests cancellation. Run checks the token after each handler in both handler loops
    ''' and then throws "Cancelled"; it never interrupts a handler or the journal loops.
    ''' </summary>
    Public Sub Cancel()
        _cancelsource.Cancel()
    End Sub


    ''' <summary>
    ''' Runs the import on a thread-pool task. Any exception is caught there: state becomes
    ''' Cancelled, the status thread is joined, and the exception is raised as the Exception event
    ''' on the sync context rather than surfacing from the task.
    ''' </summary>
    Public Sub RunAsync(ddx As MelreDorContext)

        Task.Factory.StartNew(Sub()
                                  Try
                                      Run(ddx)
                                  Catch ex As Exception
                                      AppCore.Utils.PreserveStackTrace(ex)
                                      State = States.Cancelled
                                      StopStatusEventThread()
                                      syncContext.Send(Sub()
                                                           RaiseEvent Exception(ex)
                                                       End Sub, Nothing)
                                  End Try
                              End Sub
                              )
    End Sub
    ''' <summary>
    ''' Steps run in a fixed order: validation and handler setup, then the status thread, handler
    ''' runs, journal processing and post-processing. Completed is raised only after the status
    ''' thread has been joined.
    ''' </summary>
    Public Sub Run(ddx As MelreDorContext)

        Check()
        Setup()


        ' A token source left cancelled by an earlier run is replaced, so that old request does
        ' not abort this run straight away.
        If _cancelsource.IsCancellationRequested Then
            _cancelsource = New CancellationTokenSource
        End If
        State = States.Running
        StartStatusEventThread()

        Status("Creating...")

        Dim sdk As PastelPartnerSDK = GetSDK()

        ddx.Config.GL_NotPost_Before = New Date(2000, 1, 1) 'Import trailing down of the trial balance
        ddx.Config.GL_NotPost_After = New Date(2030, 1, 1) 'for historical periods
        ' Reuses an existing "Import Balances" account or creates it as a bank-type account, so
        ' repeated runs do not create duplicates.
        Dim ga = melredor.GL.Glaccount.FindByName(ddx, "Import Balances", Nothing)
        If ga Is Nothing Then
            ga = New melredor.GL.Glaccount
            ga.Init(ddx)
            ga.acctypeno = melredor.GL.Glacctype.Bank
            ga.description = "Import Balances"
            ddx.Save(ga)
        End If
        ' Handlers must read this back with getObject(Of
        ' melredor.GL.Glaccount)("import.balances"); a different type argument gives a different
        ' key.
        setObject("import.balances", ga)

        ' Removes cached GL account config keys from any earlier import and clears the config
        ' cache, so stale values are not read back.
        ddx.runSQL("DELETE FROM C_CONFIG where CKEY like 'gl.acc.%'")
        ddx.Config.ClearCache()

        Dim count = 1
        For Each Handler In moduleHandlers
            ' Shows position and name; for example, the third of seven handlers shows "3/7 "
            ' followed by its name.
            Status("{1}/{2} {0}", Handler.Name, count, moduleHandlers.Count)
            runningModule = Handler
            Handler.Importer = Me
            ' Each handler gets its own context created from ddx rather than ddx itself.
            Handler.Run(melredor.Main.newMelreDorContext(ddx))
            System.GC.Collect()
            count += 1
            If CancelToken.IsCancellationRequested Then
                Throw New PastelPartnerException("Cancelled")
            End If
        Next

        runningModule = Nothing

        Status("Resetting Generators...")
        ddx.Application.Utility_ResetGenerators()

        Status("Processing GL Journals...")
        Dim glAdjjournals = ddx.All(Of melredor.GL.Gl_Adjustmentjournal)

        ' Invalid journals are noted and skipped, and completed ones are left alone. Only the rest
        ' are processed.
        For Each J In glAdjjournals
            Status("Processing GL Journals: #{0}", J.ajno)
            J.Detail.Load()

            If J.isValid = False Then
                Notices.Add(String.Format("AJ Journal {0}", J.Error))
                Continue For
            End If

            If J.completed Then
                Continue For
            End If
            J.Process(ddx)

        Next

        'By this stage, globally only GL Entries exist, that are not supplier/customer/reference entries

        'Process Customer Journals


        Status("Processing Customer Journals...")
        Dim customerJournals = ddx.All(Of melredor.Customer.Db_Journal)

        For Each J In customerJournals
            Status("Processing Customer Journals: #{0}", J.journalno)
            J.Details.Load()

            ' A customer journal without detail lines is deleted rather than processed.
            If J.Details.Count = 0 Then '//because of import the journals have to be saved even if they dont have any GL Entries.
                ddx.Delete(J) 'Delete journal if it only contains TB entries
                Continue For
            End If


            If J.isValid = False Then
                Notices.Add(String.Format("Customer Journal {0}", J.Error))
                Continue For
            End If

            If J.completed Then
                Continue For
            End If

            J.Process(ddx)
        Next


        'for importing customer detail, auto allocate all trans now..
        If option_CustomerDetail Then
            Status("Customer:AutoAllocate")
            Dim customers = ddx.getSQLScalarValuesInteger("select custno from dbmaster")
            For Each c In customers
                Status("Customer:AutoAllocate", customers.IndexOf(c), customers.Count)
                Dim cb = ddx.Load(Of melredor.Customer.Dbmaster)(c)
                cb.AutoAllocate(ddx)
            Next
        End If

        'Process Supplier Journals
        Status("Processing Supplier Journals...")
        Dim supplierJournals = ddx.All(Of melredor.Supplier.Cr_Journal)

        For Each J In supplierJournals
            J.Details.Load()

            If J.isValid = False Then
                Notices.Add(String.Format("Supplier Journal {0}", J.Error))
                Continue For
            End If

            If J.completed Then
                Continue For
            End If

            J.Process(ddx)
        Next

        Status("Post Processing...")
        count = 1
        ' Second pass over the same handler list in the same order, after all journals have been
        ' processed.
        For Each Handler In moduleHandlers
            Status("Post Processing {1}/{2} {0}", Handler.Name, count, moduleHandlers.Count)
            runningModule = Handler
            Handler.Importer = Me
            Handler.PostProcess(melredor.Main.newMelreDorContext(ddx))
            System.GC.Collect()
            count += 1
            If CancelToken.IsCancellationRequested Then
                Throw New PastelPartnerException("Cancelled")
            End If
        Next

        Status("Done")
        State = States.Completed
        StopStatusEventThread()
        sdk = Nothing

        syncContext.Send(Sub()
                             RaiseEvent Completed()
                         End Sub, Nothing)

    End Sub

    ''' <summary>
    ''' Writes name and value of each public instance field of T, read from this instance, followed
    ''' by a "***" separator.
    ''' </summary>
    Sub PrintToConsole(Of T)()
        Dim t1 As Type = GetType(T)

        'iterate fields in destination
        Dim destFields() = t1.GetFields(BindingFlags.Public Or BindingFlags.Instance)

        For Each df In destFields

            System.Console.WriteLine("{0}:{1}", df.Name, df.GetValue(Me))

        Next

        System.Console.WriteLine("***")

    End Sub

    Private Shared destFieldsD As New Dictionary(Of Type, FieldInfo())

    ''' <summary>
    ''' Field ix of T takes bits(ix + 1), so bits(0) is ignored. Unparsable integers, longs and
    ''' decimals become 0, and "0" or "" gives False. A four-character date holds day, month and a
    ''' two-character little-endian year; for example, codes 15, 6, 228, 7 give year 228 + 7 * 256 =
    ''' 2020, so 15 June 2020. Other lengths set the field to Nothing. A byte field takes the code
    ''' of the first character, and unsupported field types throw.
    ''' </summary>
    Public Shared Sub FillStruct(Of T)(ByRef bits As String(), ByRef row As T)

        'iterate fields in destination

        Dim structType As Type = GetType(T)

        Dim destFields() As FieldInfo

        If destFieldsD.ContainsKey(structType) Then
            destFields = destFieldsD(structType)
        Else
            destFields = structType.GetFields(BindingFlags.Public Or BindingFlags.Instance)
        End If

        ' Fields are set on one boxed copy and unboxed back into row; calling SetValue on a
        ' structure passed directly would change only a temporary copy.
        Dim boxed As Object = row
        For ix = 0 To destFields.Length - 1
            Dim df = destFields(ix)
            Dim value As Object = Nothing
            Dim s As String = bits(ix + 1)
            Select Case df.FieldType
                Case GetType(String)
                    value = s
                Case GetType(Integer)
                    If Integer.TryParse(s, value) = False Then
                        value = 0
                    End If
                Case GetType(Long)
                    If Long.TryParse(s, value) = False Then
                        value = 0
                    End If
                Case GetType(Boolean)
                    If s = "0" Or s = "" Then
                        value = False
                    Else
                        value = True
                    End If
                Case GetType(Decimal)
                    If Decimal.TryParse(s, value) = False Then
                        value = 0D 'Always be 0, not null .. decimal values not able to be null anyway
                    End If
                Case GetType(DateTime)
                    If s.Length = 4 Then
                        Dim d = Asc(s(0))
                        Dim m = Asc(s(1))
                        Dim y = Asc(s(2)) + Asc(s(3)) * 256

                        value = DateSerial(y, m, d)
                    Else
                        value = Nothing
                    End If
                Case GetType(Byte) '1 Byte Integer
                    If String.IsNullOrWhiteSpace(s) = False Then
                        value = CByte(Asc(s))
                    End If
                Case Else
                    Throw New Exception("Type Not Implemented:" & df.FieldType.ToString())
            End Select
            df.SetValue(boxed, value)
        Next
        row = CType(boxed, T)

    End Sub

    'A dictionary of key = type.ToString + ":" + reference
    Dim ObjectRegistry As New Concurrent.ConcurrentDictionary(Of String, Object)

    ''' <summary>
    ''' A later call with the same type and reference replaces the stored object.
    ''' </summary>
    Public Sub setObject(Of T)(reference As String, ob As T)

        ' The type name keeps equal references for different types apart, e.g.
        ' "melredor.GL.Glaccount:import.balances".
        Dim key As String = String.Format("{0}:{1}", GetType(T).ToString, reference)
        ObjectRegistry.Item(key) = ob

    End Sub
    ''' <summary>
    ''' The dictionary indexer throws KeyNotFoundException when nothing was stored under T and
    ''' reference.
    ''' </summary>
    Public Function getObject(Of T)(reference As String) As T
        Dim key As String = String.Format("{0}:{1}", GetType(T).ToString, reference)
        Return ObjectRegistry(key)
    End Function


    Dim _lock As New Object

    ''' <summary>
    ''' Keyed by type name; each inner dictionary maps a Pastel identifier to the local integer ID
    ''' for that type.
    ''' </summary>
    Dim Registry As New Concurrent.ConcurrentDictionary(Of String, Concurrent.ConcurrentDictionary(Of String, Integer))


    ''' <summary>
    ''' The lock makes the create-if-missing step and the store a single unit, so two threads cannot
    ''' both create the inner dictionary for one type. Setting an existing Pastel ID overwrites its
    ''' local ID.
    ''' </summary>
    Public Sub setMapping(Of T)(pastelID As String, localID As Integer)
        Dim type = GetType(T).ToString
        SyncLock _lock
            If Not Registry.ContainsKey(type) Then
                Registry(type) = New Concurrent.ConcurrentDictionary(Of String, Integer)
            End If
            Registry(type)(pastelID) = localID
        End SyncLock
    End Sub

    ''' <summary>
    ''' Throws KeyNotFoundException if the type or the Pastel ID was never mapped; check with
    ''' hasLocalID first.
    ''' </summary>
    Public Function getLocalID(Of T)(pastelID As String) As Integer

        Dim type = GetType(T).ToString
        Return Registry(type)(pastelID)

    End Function

    Public Function hasLocalID(Of T)(pastelID As String) As Boolean
        Dim type = GetType(T).ToString
        If Registry.ContainsKey(type) = False Then
            Return False
        End If
        Return Registry(type).ContainsKey(pastelID)
    End Function

    ''' <summary>
    ''' Reverse lookup by linear scan; returns the first key whose local ID matches, or Nothing. It
    ''' throws if T has no mappings at all.
    ''' </summary>
    Public Function getPastelID(Of T)(localID As Integer) As String
        Dim type = GetType(T).ToString()
        For Each key In Registry(type).Keys
            If Registry(type)(key) = localID Then
                Return key
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' True once any mapping has been stored for T, even if that mapping is the only one.
    ''' </summary>
    Public Function hasAnyLocalID(Of T)() As Boolean
        Dim type = GetType(T).ToString()
        Return Registry.ContainsKey(type)

    End Function

    Public StatusStack As New Concurrent.ConcurrentQueue(Of String)

    ''' <summary>
    ''' Formats with String.Format and queues the text for the status thread; only the most recent
    ''' queued message is shown in each pass.
    ''' </summary>
    Protected Sub Status(s As String, ParamArray args As Object())
        StatusStack.Enqueue(String.Format(s, args))
    End Sub

End Class
