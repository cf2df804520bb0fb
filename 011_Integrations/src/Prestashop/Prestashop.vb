' Both classes synchronise each Prestashop site record that has export or import switched on. For
' each site they build a Prestashop object, copy the site's and the config's settings into it,
' verify it and then run it. PrestashopScheduledTask is the unattended path: it only runs while
' the autosync config is on, uses a busy flag and a lastsync timestamp in config, and takes its
' sync mode from config. PrestashopAll is the caller-driven path: it passes progress and
' exceptions to its base class, adds up new order counts and notices, and can stop on
' cancellation. Both turn each site's task percentage into an overall percentage.
Imports melredor
Imports melredor.App.Inventory
Imports melredor.App.FinancialAccounting
Imports melredor.App.Customer
Imports melredor.App
Imports AppCore

Namespace Prestashop

    Public Class PrestashopScheduledTask
        Implements melredor.IScheduledTask

        Public Property ForceRun As Boolean = False

        Public Event Progress(processedPercent As Integer, message As String) Implements IScheduledTask.Progress

        ''' <summary>
        ''' Runs Maintenance first, then drops sites with neither export nor import enabled. It
        ''' loops over a copy so that removing items never changes the collection being enumerated.
        ''' </summary>
        Private Function GetActiveSites(ddx As MelreDorContext) As MelreDorBindingList(Of App.Core_Prestashop_Site)

            App.Core_Prestashop_Site.Maintenance(ddx)


            Dim sites = ddx.All(Of App.Core_Prestashop_Site)

            For Each site In New List(Of App.Core_Prestashop_Site)(sites)

                If Not site.do_export And Not site.do_import Then sites.Remove(site)

            Next

            Return sites

        End Function

        Public Function GetRunInfo(ddx As MelreDorContext) As melredor.ScheduledTaskRunInfo Implements IScheduledTask.GetRunInfo

            Dim ret As New ScheduledTaskRunInfo()

            ' ForceRun enables the task even when the autosync config is off.
            If ForceRun Then
                ret.Enabled = True
            Else

                ret.Enabled = ddx.Config.getConfigBool("integrate.prestashop.autosync")

            End If

            ret.StartTime = New DateTime(2000, 1, 1, 0, 0, 0)
            Dim runminutes As Integer
            ' The interval comes from syncinterval, in minutes, only while autosync is on;
            ' otherwise it is one minute. For example, syncinterval 15 gives a TimeSpan of 15
            ' minutes.
            If ddx.Config.getConfigBool("integrate.prestashop.autosync") = True Then
                runminutes = ddx.Config.getConfigInt("integrate.prestashop.syncinterval")
            Else
                runminutes = 1
            End If
            ret.RunInterval = New TimeSpan(0, runminutes, 0)
            ret.TaskName = "Prestashop"
            Return ret

        End Function

        Public Sub Run(ddx As MelreDorContext) Implements IScheduledTask.Run

            'do nothing if autosync is not enabled

            If ddx.Config.getConfigBool("integrate.prestashop.autosync") = False Then Exit Sub

            'check if scheduled run is already running
            Dim busy = ddx.Config.getConfigBool("integrate.prestashop.sync.busy", False)

            ' A busy flag counts as stale once lastsync is more than 40 minutes old. For example,
            ' at 45 minutes the flag is cleared and the run goes on, while at 10 minutes this run
            ' is skipped.
            If busy Then
                Dim a = DateTime.Now - ddx.Config.getConfigDatetime("integrate.prestashop.lastsync", False)

                If a.TotalMinutes > 40 Then
                    ddx.Config.setConfig("integrate.prestashop.sync.busy", False)
                Else
                    Exit Sub
                End If
            End If

            ' Stamped before any work starts, so the 40-minute busy check measures from the start
            ' of the latest run.
            ddx.Config.setConfig("integrate.prestashop.lastsync", DateTime.Now)

            App.Core_Prestashop_Site.Maintenance(ddx)

            Dim sites = GetActiveSites(ddx)

            Dim siteno As Integer = 0
            Dim totalprogress = sites.Count
            Dim onesiteperc As Decimal = 0

            For Each site In sites

                ' This is the share of progress already used by finished sites. With 4 sites and
                ' siteno 1, the integer division yields 0.25, which gives 25. An empty site list
                ' never enters the loop, so the count of zero is never divided by.
                onesiteperc = (siteno / totalprogress) * 100

                Dim p As New Prestashop(site)

                p.setUISyncContext()
                AddHandler p.Progress, Sub(total, taskperc, taskmsg)
                                           Dim c As Decimal = 0
                                           ' The task percentage is scaled down by the site count
                                           ' and added to the site's base. With 4 sites, base 25
                                           ' and taskperc 50, this gives 37.5, which CInt rounds
                                           ' to 38.
                                           c = onesiteperc + ((taskperc / totalprogress))
                                           RaiseEvent Progress(CInt(c), String.Format("{0} {1}", site.url, taskmsg))
                                       End Sub

                p.RemoveUnused = True
                p.DoExport = site.do_export
                p.DoImport = site.do_import
                p.siteno = site.siteno
                p.store_domain = site.url
                p.APIKEY = site.webservice_apikey
                p.ShippingStockNo = ddx.Config.getConfig("integrate.prestashop.shipping_stockno")
                p.DiscountStockNo = ddx.Config.getConfig("integrate.prestashop.discount.stockno")

                ' Only "F" selects a full sync. Any other value syncs stock levels and orders,
                ' with removal of unused items and server-side verification turned off.
                Dim synctype = ddx.Config.getConfigStr("integrate.prestashop.autosync.type")
                If synctype = "F" Then
                    p.SyncMode = PrestashopSyncModes.Full
                Else
                    p.SyncMode = PrestashopSyncModes.StockLevelsOrders
                    p.RemoveUnused = False
                    p.VerifyServerSide = False
                End If



                ' A site that fails verification is reported through Progress and skipped, and is not
                ' counted in siteno.
                Try
                    p.Verify(ddx)
                Catch ex As Exception
                    RaiseEvent Progress(CInt(onesiteperc), String.Format("{0} {1}", site.url, ex.Message))
                    Continue For
                End Try

                ' An exception from Run is not caught here, so it leaves this Sub and skips the
                ' remaining sites. The Finally still clears the busy flag first.
                Try

                    p.Run(ddx)

                Finally
                    'release the busy flag in any case
                    ddx.Config.setConfig("integrate.prestashop.sync.busy", False)

                End Try

                siteno = siteno + 1


            Next

            ' Stamped again at the end, so the next busy check measures from completion.
            ddx.Config.setConfig("integrate.prestashop.lastsync", DateTime.Now)
        End Sub
    End Class

    Public Class PrestashopAll
        Inherits melredor.TotalAndTaskProgressBase


        Public Property SyncMode As PrestashopSyncModes = PrestashopSyncModes.Full
        Public Property SelectedOnly As Boolean = False
        Public Property SelectedSites As New MelreDorBindingList(Of App.Core_Prestashop_Site)
        Public Property Notices As New List(Of String)
        Public Property RemoveUnused As Boolean = True
        Public Property VerifyServerSide As Boolean = False
        ''' <summary>
        ''' Summed over every site whose Run finishes without an exception.
        ''' </summary>
        Public Property NewOrderCount As Integer = 0

        Private Function GetActiveSites(ddx As MelreDorContext) As MelreDorBindingList(Of App.Core_Prestashop_Site)

            App.Core_Prestashop_Site.Maintenance(ddx)


            Dim sites = ddx.All(Of App.Core_Prestashop_Site)

            For Each site In New List(Of App.Core_Prestashop_Site)(sites)

                If Not site.do_export And Not site.do_import Then sites.Remove(site)

            Next

            Return sites

        End Function

        Public Overrides Sub Run(ddx As MelreDorContext)

            Dim sites As MelreDorBindingList(Of App.Core_Prestashop_Site)
            ' Selected sites are used exactly as given, without Maintenance or the export/import
            ' filter.
            If SelectedOnly = True Then
                sites = Me.SelectedSites
            Else
                sites = GetActiveSites(ddx)
            End If

            Dim siteno As Integer = 0
            Dim totalprogress = sites.Count
            Dim onesiteperc As Decimal = 0

            ddx.Config.setConfig("integrate.prestashop.lastsync", DateTime.Now)

            For Each site In sites

                onesiteperc = (siteno / totalprogress) * 100

                Dim p As New Prestashop(site)

                p.setUISyncContext()
                AddHandler p.Progress, Sub(total, taskperc, taskmsg)
                                           Dim c As Decimal = 0
                                           c = taskperc
                                           ' Uses the same scaling as the scheduled task. The
                                           ' result is passed to ReportProgress as both the total
                                           ' and the task value.
                                           c = onesiteperc + (c / totalprogress)
                                           ReportProgress(c, c, taskmsg)
                                       End Sub

                AddHandler p.Exception, Sub(ex As Exception)
                                            ReportException(ex)
                                        End Sub


                p.SyncMode = SyncMode
                p.RemoveUnused = RemoveUnused
                p.VerifyServerSide = VerifyServerSide


                p.DoExport = site.do_export
                p.DoImport = site.do_import
                p.store_domain = site.url
                p.siteno = site.siteno
                p.APIKEY = site.webservice_apikey
                p.ShippingStockNo = ddx.Config.getConfig("integrate.prestashop.shipping_stockno")
                p.DiscountStockNo = ddx.Config.getConfig("integrate.prestashop.discount.stockno")
                ' Sharing the base class's cancellation source lets a cancel request reach the
                ' site currently running.
                p.cts = cts


                ' Verify sits outside the Try, so a verification failure ends the whole Run here.
                ' The scheduled task instead skips that site.
                p.Verify(ddx)

                Try

                    p.Run(ddx)

                Catch ex As Exception
                    ReportException(ex)
                    siteno = siteno + 1
                    Continue For
                Finally
                End Try

                siteno = siteno + 1

                Me.NewOrderCount += p.NewOrderCount

                Me.Notices.AddRange(p.Notices)

                If p.VerifyServerSide Then ddx.Config.setConfig("integrate.prestashop.stats.verifyserverside.last", Date.Now)
                ' Overwritten for each site, so it ends up holding the retry count of the last
                ' site that finished.
                ddx.Config.setConfig("integrate.prestashop.stats.retrycount", p.Stats_RetryCount)

                ' Cancellation is checked only after a site finishes without an exception.
                If cts.IsCancellationRequested Then Exit For
            Next

            ddx.Config.setConfig("integrate.prestashop.lastsync", DateTime.Now)
        End Sub
    End Class

End Namespace
