' Imports records from Pastel Partner data modules into local objects on behalf of a PastelPartner
' importer, which holds the data path, cancellation token, exception list and ID mappings that the
' helpers here forward to. Deliver caches a module as a .sipd file on first use, with
' ExtractToSIPD pulling each record through the SDK, and then replays that file row by row to a
' handler, checking each row's leading status code. DeliverP runs the replay on its own thread and
' feeds the rows to a multi-consumer database task, so rows are handled in parallel. Subclasses
' supply Run and Name and may override PostProcess. Progress text goes to StatusStack.
Imports System.IO
Imports PasSDK
Imports melredor
Imports melredor.Common

Public MustInherit Class PastelPartnerBase

    ''' <summary>
    ''' A concurrent queue, so the producer thread and the consumer workers in DeliverP can all post
    ''' progress at once. Messages are dequeued first in, first out.
    ''' </summary>
    Public StatusStack As New System.Collections.Concurrent.ConcurrentQueue(Of String)

    Protected Sub Status(ByVal s As String, ByVal ParamArray args() As Object)
        StatusStack.Enqueue(String.Format(s, args))
    End Sub
    ''' <summary>
    ''' Every mapping and delivery helper below goes through this property, so it must be set before
    ''' any of them is called.
    ''' </summary>
    Private _Importer As PastelPartner
    Public Property Importer As PastelPartner
        Get
            Return _Importer
        End Get
        Set(ByVal value As PastelPartner)
            _Importer = value
        End Set
    End Property
    Public Sub setObject(Of T)(ByVal reference As String, ByVal ob As T)
        Importer.setObject(Of T)(reference, ob)
    End Sub
    Public Function getObject(Of T)(ByVal reference As String) As T
        Return Importer.getObject(Of T)(reference)
    End Function
    Public Sub setMapping(Of T)(ByVal pastelID As String, ByVal localID As Integer)
        Importer.setMapping(Of T)(pastelID, localID)
    End Sub
    Public Function getLocalID(Of T)(ByVal pastelID As String) As Integer
        Return Importer.getLocalID(Of T)(pastelID)
    End Function
    ''' <summary>
    ''' Maps the Pastel ID to a local ID through Importer, then loads that ID through the context's
    ''' LoadCached.
    ''' </summary>
    Public Function getLocalObject(Of T As {New, DDbase})(ByVal ddx As MelreDorContext, ByVal pastelID As String) As T
        Dim ID As Integer = getLocalID(Of T)(pastelID)
        Return ddx.LoadCached(Of T)(ID)
    End Function
    Public Function hasLocalID(Of T)(ByVal pastelID As String) As Boolean
        Return Importer.hasLocalID(Of T)(pastelID)
    End Function
    Public Function hasAnyLocalID(Of T)() As Boolean
        Return Importer.hasAnyLocalID(Of T)()

    End Function

    Public Function getPastelID(Of T)(ByVal localID As Integer) As String
        Return Importer.getPastelID(Of T)(localID)
    End Function

    Function RecordCount(ByRef sdk As PasSDK.PastelPartnerSDK, ByVal moduname As String) As Integer
        Return sdk.NumberOfRecords(moduname)
    End Function
    ''' <summary>
    ''' Replays a cached module file: a UInt32 count followed by length-prefixed strings, each one a
    ''' "|"-separated row.
    ''' </summary>
    Private Sub DeliverSIPD(ByVal moduname As String, ByVal handler As DeliverRow, Optional ByVal HasPrependError As Boolean = True, Optional ByVal DoProgress As Boolean = True)

        Dim Filename As String = Path.Combine(Importer.DataPath, String.Format("{0}.sipd", moduname))
        Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read)
            Using br As New BinaryReader(fs)
                Dim count As UInt32 = br.ReadUInt32()
                Dim Result As String
                Dim sp As Decimal
                ' The loop runs count + 1 times, matching the count + 1 strings ExtractToSIPD
                ' writes for the same count. For example, count 3 reads four rows.
                For n As Integer = 0 To count

                    Result = br.ReadString()
                    If DoProgress Then
                        ' For example, n = 50 of count 200 gives 25, shown as "module: 25%
                        ' (50/200)". When count is 0, sp stays 0.
                        If count > 0 Then sp = System.Math.Round((n / CDbl(count)) * 100)
                        Status("{2}: {3}% ({0:n0}/{1:n0})", n, count, moduname, sp)

                    End If


                    Dim rr() As String = Split(Result, "|")
                    Result = Nothing
                    ' Field 0 is a status code. "9" ends delivery, "5" and "2" skip the row, and
                    ' any code other than "0" throws, which stops delivery.
                    If HasPrependError Then
                        If rr(0) = "9" Then
                            Return ' end of file
                        End If
                        If rr(0) = "5" Then
                            Continue For
                        End If
                        If rr(0) = "2" Then 'ignore this one
                            Continue For
                        End If
                        If rr(0) = "1" Then
                            Throw New Exception("File not found")
                        End If
                        If rr(0) = "8" Then
                            Throw New Exception("File Error: Invalid Positioning")
                        End If
                        If rr(0) <> "0" Then 'This is a failure of some kind
                            Throw New Exception(String.Format("SDK Row Error:{0} = {1}", rr(0), If(rr.Length > 1, rr(1), String.Empty)))
                        End If
                    Else
                        ' Rows without a status code get a "0" prepended, so handlers always find
                        ' the data starting at index 1.
                        Dim srl As New List(Of String)(rr)
                        srl.Insert(0, "0")
                        rr = srl.ToArray()
                    End If
                    ' A failing handler only records its exception, and the remaining rows are
                    ' still delivered.
                    Try
                        handler(rr)
                    Catch ex As Exception
                        Importer.Exceptions.Add(ex)
                    End Try


                    rr = Nothing

                    ' Checked after each row, so a cancel stops delivery within one row.
                    If Importer.CancelToken.IsCancellationRequested Then
                        Throw New PastelPartnerException("Cancelled")
                    End If

                Next
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' FileMode.Create truncates any earlier cache, and a cancelled or failed extract deletes its
    ''' partial file.
    ''' </summary>
    Protected Sub ExtractToSIPD(ByVal moduname As String)
        ' Uses a fresh SDK instance rather than the shared one from GetSDK.
        Dim sdk As PastelPartnerSDK = Importer.GetNewSDKInstance()
        Dim max_count As UInt32 = sdk.NumberOfRecords(moduname)
        Dim filename As String = Path.Combine(Importer.DataPath, String.Format("{0}.sipd", moduname))
        Dim sw As New Stopwatch
        sw.Start()
        Dim looplist As New List(Of Integer)

        Dim tick As Decimal = 0

        Dim fc As Short = 0
        fc = 0
        Try
        Using fs As New FileStream(filename, FileMode.Create, FileAccess.Write)
            Using bw As New BinaryWriter(fs)
                Dim sp As Decimal
                Dim Result As String
                bw.Write(max_count)
                ' Writes max_count + 1 records, the same number DeliverSIPD reads back.
                For n As Integer = 0 To max_count

                    If max_count > 0 Then sp = System.Math.Round((n / CDbl(max_count)) * 100)
                    ' Every 100 rows the rate is recalculated. For example, 100 rows in 0.4 s
                    ' gives 250 ops/sec, and the timer restarts.
                    If looplist.Count >= 100 Then
                        tick = looplist.Count / sw.Elapsed.TotalSeconds
                        tick = Math.Floor(tick)
                        looplist.Clear()
                        sw.Restart()
                    End If
                    looplist.Add(n)
                    ' Limits status messages to the first ten rows and every hundredth row after
                    ' that.
                    If n < 10 Or n Mod 100 = 0 Then
                        Status("Extract Data {2}: ({0:n0}/{1:n0} | {3} ops/sec)", n, max_count, moduname, tick)
                    End If
                    If n = 0 Then
                        ' The first record is positioned with a key of 20 NUL characters, and
                        ' GetNext walks on from there using the same fc.
                        Result = sdk.GetNearest(moduname, fc, New String(ChrW(0), 20))
                    Else
                        Result = sdk.GetNext(moduname, fc)
                    End If
                    ' BinaryWriter.Write(String) writes a length prefix, which is what
                    ' BinaryReader.ReadString expects.
                    bw.Write(Result)
                    If Importer.CancelToken.IsCancellationRequested Then
                        Throw New PastelPartnerException("Cancelled")
                    End If
                Next
            End Using
        End Using
        Catch
            ' By this point the Using blocks have closed the stream, so the delete can succeed.
            ' Without it, Deliver would treat the partial file as a finished cache.
            File.Delete(filename)
            Throw
        End Try
        sw.Stop()

    End Sub

    Public Sub Deliver(ByVal moduname As String, ByVal handler As DeliverRow, Optional ByVal HasPrependError As Boolean = True, Optional ByVal DoProgress As Boolean = True)


        Dim Filename As String = Path.Combine(Importer.DataPath, String.Format("{0}.sipd", moduname))
        ' The file's presence alone decides. An existing cache is replayed without checking the
        ' SDK again, so deleting the file forces a fresh extract.
        If Not File.Exists(Filename) Then
            ExtractToSIPD(moduname)
        End If
        DeliverSIPD(moduname, handler, HasPrependError, DoProgress)

    End Sub

    ''' <summary>
    ''' ByRef lets a handler replace the row array it is given.
    ''' </summary>
    Public Delegate Sub DeliverRow(ByRef bits() As String)

    ''' <summary>
    ''' Runs Deliver on a separate producer thread that queues rows, while the calling thread runs
    ''' the consumers that invoke handler with their own context.
    ''' </summary>
    Public Sub DeliverP(ByVal ddx As MelreDorContext, ByVal moduname As String, ByVal handler As DeliverPRow, Optional ByVal HasPrependError As Boolean = True, Optional singlemode As Boolean = False)
        Dim sdk As PastelPartnerSDK = Importer.GetSDK()
        Dim RowCount As Integer = RecordCount(sdk, moduname)
        Dim Exceptions As New List(Of Exception)
        Dim rc As Integer
        Dim dc As Integer
        Dim dbt As New MultiConsumerTaskWithDBTask(Of String())(
            Sub(addx As MelreDorContext, bits() As String)
                handler(addx, bits)
                System.Threading.Interlocked.Increment(dc)
                Dim pc As Double
                ' -1 marks the percentage as unknown when the SDK reports no records, which also
                ' avoids dividing by zero.
                If RowCount = 0 Then
                    pc = -1
                Else
                    pc = System.Math.Round((dc / CDbl(RowCount)) * 100)
                End If
                ' Q is rows queued but not yet handled. For example, rc 500 and dc 420 show Q: 80.
                Status("{0}:{1}% {2} of {3} (Q: {4})", moduname, pc, dc, RowCount, rc - dc)
            End Sub)
        dbt.SetItemQueueSize(100000) 'don't want to load it all up too quickly
        dbt.cts = Importer._cancelsource
        dbt.ItemQueueFinishedAdding = False
        dbt.item_count = RowCount 'used for tidy exit
        ' Single mode uses one worker with savepoints and a fixed pace instead of automatic
        ' throughput tuning.
        If singlemode Then
            dbt.workercount = 1
            dbt.AutoManageTPS = False
            dbt.UseSavepoints = True
        End If
        Dim thr As New System.Threading.Thread(
            Sub()
                Try
                    ' DoProgress is False, so only the consumer's status line reports progress.
                    Deliver(moduname,
                            Sub(ByRef bits() As String)
                                dbt.Add(bits)
                                System.Threading.Interlocked.Increment(rc)
                            End Sub, HasPrependError, False)


                Catch ex As Exception
                    AppCore.Utils.PreserveStackTrace(ex)
                    Exceptions.Add(ex)
                End Try
                ' Set after the Try block, so the consumers are told adding has finished even when
                ' Deliver throws.
                dbt.ItemQueueFinishedAdding = True

            End Sub)
        ' The producer thread runs in a single-threaded apartment.
        thr.SetApartmentState(Threading.ApartmentState.STA)
        thr.Name = "DeliverP2-PastelRows"
        thr.Start()
        ' Run blocks the calling thread while it consumes. Join then waits for the producer before
        ' its exceptions are read.
        dbt.Run(ddx)
        thr.Join()
        ' Producer and consumer exceptions are merged and handed to Importer rather than thrown.
        For Each ex As Exception In dbt.Exceptions
            Exceptions.Add(ex)
        Next
        For Each ex As Exception In Exceptions
            Importer.Exceptions.Add(ex)
        Next

    End Sub
    ''' <summary>
    ''' Shared, so one lookup instance serves every importer. Because it is typed as Object,
    ''' AddressParse is bound at runtime.
    ''' </summary>
    Private Shared OPL As Object = OfflinePostcodeLookup.ZA()
    Public Function ParseAddress(ByVal lines As List(Of String)) As AddressEntry
        ' The lines are joined with CRLF into one text block before parsing.
        Return OPL.AddressParse(String.Join(vbCrLf, lines))
    End Function
    Public Delegate Sub DeliverPRow(ByVal ddx As MelreDorContext, ByRef bits() As String)
    ''' <summary>
    ''' Does nothing by default. Subclasses override it to add their own step.
    ''' </summary>
    Public Overridable Sub PostProcess(ByVal ddx As MelreDorContext)
    End Sub

    Public MustOverride Sub Run(ByVal ddx As MelreDorContext)
    Public MustOverride Property Name As String

End Class
