/*
 * Replicates between two nodes. Each side's server number is fetched, and each side builds a
 * replication request for the other's server number. Changes are then extracted from A with B's
 * request and imported into B, then the same runs in reverse, so argument order decides which node
 * answers which request. An import failing with HistoryMissingException is retried by extracting
 * again, up to three attempts per direction. Sync runs asynchronously with cancellation and
 * change-set file cleanup, SyncNonAsync blocks on local nodes, and SyncOneWay copies in a single
 * direction.
 */
using AppCore;
using System;
using System.Diagnostics;
using System.Threading;
using System.Threading.Tasks;

namespace ReplicationCore
{
    public class ReplicationSync
    {
        /// <summary>
        /// Duration covers the whole run. SizeInBytes sums every extracted change set that was
        /// imported or attempted, including retried attempts.
        /// </summary>
        public class SyncStats
        {
            public TimeSpan Duration;
            public long SizeInBytes;
        }

        /// <summary>
        /// callback receives progress text. Cancellation is checked only at fixed points between
        /// steps and surfaces as OperationCanceledException; the token is not passed to the nodes.
        /// </summary>
        public static async Task<SyncStats> Sync(
            IReplicationNode A,IReplicationNode B, 
            Action<string> callback = null,CancellationToken cancelToken=default)
        {
            if(callback == null)
            {
                callback = (m) => { };
            }

            // Makes the rest run as a continuation, so the caller gets its Task back before any
            // node call is made.
            await Task.Yield();
            var stats = new SyncStats();
            Stopwatch sw = new Stopwatch();
            sw.Start();
            // Records every change set file produced, so the finally block can delete them whether
            // the sync succeeds, is cancelled or fails.
            System.Collections.Generic.HashSet<string> FilesToCleanup = new System.Collections.Generic.HashSet<string>();
            try
            {
                var swE = new Stopwatch();
                callback(B.NodeName + ") GetServerNo");
                swE.Restart();
                // Server numbers are fetched one after the other, B first; each one is passed to
                // the other side's request.
                int ServerNoB = await B.GetServerNo().ConfigureAwait(false);
                swE.Stop();
                callback("GetServerNo Elapsed: "+Utils.HumanizeTimeSpan(swE.Elapsed, true));

                callback(A.NodeName + ") GetServerNo");
                swE.Restart();
                int ServerNoA = await A.GetServerNo().ConfigureAwait(false);
                swE.Stop();
                callback("GetServerNo Elapsed: " + Utils.HumanizeTimeSpan(swE.Elapsed, true));

                // Both requests are started before awaiting so they prepare concurrently. A's
                // request is built for B's server number and later handed to B's extraction, and
                // vice versa.
                var reqAtask = A.GetReplicationRequest(ServerNoB);
                var reqBtask = B.GetReplicationRequest(ServerNoA);
                cancelToken.ThrowIfCancellationRequested();
                callback(A.NodeName +"+"+B.NodeName + ") Prepare Request");
                swE.Restart();
                await Task.WhenAll(reqAtask, reqBtask).ConfigureAwait(false);
                var reqA = reqAtask.Result;
                var reqB = reqBtask.Result;
                swE.Stop();
                callback("Prepare Request Elapsed: "+Utils.HumanizeTimeSpan(swE.Elapsed,true));

                int retrycount = 0;
            // Retry loop: an import that hits HistoryMissingException re-runs the extraction with
            // the same request. On the third failure, when retrycount reaches 3, the exception
            // propagates; every other path leaves through a break after one pass.
            while (retrycount <= 2)
            {
                callback(A.NodeName + ") Extract Changes");
                swE.Restart();
                GetChangeSetAsFileResult ExtractFromA = await A.GetChangeSetAsFile(reqB).ConfigureAwait(false);
                swE.Stop();
                callback("Extract Elapsed: " + Utils.HumanizeTimeSpan(swE.Elapsed, true));
                cancelToken.ThrowIfCancellationRequested();
                if (ExtractFromA.HasChanges)
                {
                    // The file is queued for deletion before the import, so it is removed even if
                    // the import throws or is retried.
                    FilesToCleanup.Add(ExtractFromA.ChangeSetFilename);
                    stats.SizeInBytes += ExtractFromA.SizeInBytes;
                    callback(B.NodeName + ") Import Changes ");
                    swE.Restart();
                    try
                    {
                        await B.ImportChangeSetFromFile(ExtractFromA.ChangeSetFilename).ConfigureAwait(false);
                    }
                    catch (HistoryMissingException)
                    {
                        retrycount++;
                        if (retrycount >2) throw;
                        continue;
                    }
                    swE.Stop();

                    callback("Import Elapsed: " + Utils.HumanizeTimeSpan(swE.Elapsed, true));
                }
                else
                {
                    callback(A.NodeName + ") Has No Changes ");
                    break;
                }
                break;
            }
            retrycount = 0;
            while (retrycount <= 2)
            {
                callback(B.NodeName + ") Extract Changes");
                swE.Restart();
                GetChangeSetAsFileResult ExtractFromB = await B.GetChangeSetAsFile(reqA).ConfigureAwait(false);
                swE.Stop();
                callback("Extract Elapsed: " + Utils.HumanizeTimeSpan(swE.Elapsed, true));
                cancelToken.ThrowIfCancellationRequested();
                if (ExtractFromB.HasChanges)
                {
                    FilesToCleanup.Add(ExtractFromB.ChangeSetFilename);
                    stats.SizeInBytes += ExtractFromB.SizeInBytes;
                    callback(A.NodeName + ") Import Changes");
                    swE.Restart();
                    try
                    {
                        await A.ImportChangeSetFromFile(ExtractFromB.ChangeSetFilename).ConfigureAwait(false);
                    }
                    catch (HistoryMissingException)
                    {
                        retrycount++;
                        if (retrycount > 2) throw;
                        continue;
                    }

                    swE.Stop();
                    callback("Import Elapsed: " + Utils.HumanizeTimeSpan(swE.Elapsed, true));
                }
                else
                {
                    callback(B.NodeName + ") Has No Changes ");
                    break;
                }
                break;
            }
            }
            finally
            {
                // Cleanup errors are swallowed so they never replace the sync's own exception or
                // result. A failing delete does stop the remaining deletions.
                try
                {
                    foreach(var fil in FilesToCleanup)
                    {
                        if (System.IO.File.Exists(fil))
                            System.IO.File.Delete(fil);
                    }
                }catch(Exception)
                {

                }
            }
            // Reached only when no exception escaped, so a run that throws returns no statistics.
            sw.Stop();
            stats.Duration = sw.Elapsed;
            // Earlier checks throw, so this branch reports only cancellation that arrived after
            // the last check.
            if (cancelToken.IsCancellationRequested)
            {
                callback("Sync Cancelled [" + Utils.HumanizeTimeSpan(stats.Duration, true) + "|" + Utils.HumanizeBytes(stats.SizeInBytes) + "]");
            }
            else
            {
                callback("Sync Complete [" + Utils.HumanizeTimeSpan(stats.Duration, true) + "|" + Utils.HumanizeBytes(stats.SizeInBytes) + "]");
            }
            return stats;
        }

        /// <summary>
        /// Same two-way sequence using blocking calls on LocalReplicationNode. Requests are
        /// prepared one after another, there is no cancellation, change set files are left in
        /// place, and timings are reported in raw seconds.
        /// </summary>
        public static SyncStats SyncNonAsync(
            LocalReplicationNode A, 
            LocalReplicationNode B, 
            Action<string> callback = null,
            bool Rebuild = false)
        {
            if (callback == null)
            {
                callback = (m) => { };
            }
            var stats = new SyncStats();
            Stopwatch sw = new Stopwatch();
            sw.Start();

            Stopwatch swE = new Stopwatch();
            callback("B) GetServerNoSync");
            swE.Restart();
            int ServerNoB = B.GetServerNoSync();
            swE.Stop();
            callback (string.Format("Elapsed: {0}", swE.Elapsed.TotalSeconds));
            callback("A) GetServerNoSync");
            swE.Restart();
            int ServerNoA = A.GetServerNoSync();
            swE.Stop();
            callback(string.Format("Elapsed: {0}", swE.Elapsed.TotalSeconds));

            callback("A) Prepare Request");
            swE.Restart();
            var reqA = A.GetReplicationRequestSync(ServerNoB);
            swE.Stop();
            callback(string.Format("Elapsed: {0}",swE.Elapsed.TotalSeconds));
            callback("B) Prepare Request");
            swE.Restart();
            var reqB = B.GetReplicationRequestSync(ServerNoA);
            swE.Stop();
            callback(string.Format("Elapsed: {0}", swE.Elapsed.TotalSeconds));


            int retrycount = 0;
            // Up to three attempts, as in Sync; when A has no changes, the loop ends at the break
            // without an import.
            while (retrycount<=2)
            {
                callback("A) Extract Changes");
                swE.Restart();
                var ExtractFromA = A.GetChangeSetAsFileSync(reqB);
                swE.Stop();
                callback(string.Format("Extract Elapsed: {0}", swE.Elapsed.TotalSeconds));
                if (ExtractFromA.HasChanges)
                {
                    stats.SizeInBytes += ExtractFromA.SizeInBytes;
                    callback("B) Import Changes ");
                    swE.Restart();
                    try
                    {
                        B.ImportChangeSetFromFileSync(ExtractFromA.ChangeSetFilename);
                    }catch(HistoryMissingException)
                    {
                        retrycount++;
                        if (retrycount>2) throw;
                        continue;
                    }
                    swE.Stop();
                    callback(string.Format("Import Elapsed: {0}", swE.Elapsed.TotalSeconds));
                }
                break;
            }
            retrycount = 0;
            while (retrycount <= 2)
            {
                callback("B) Extract Changes");
                swE.Restart();
                var ExtractFromB = B.GetChangeSetAsFileSync(reqA);
                swE.Stop();
                callback(string.Format("Extract Elapsed: {0}", swE.Elapsed.TotalSeconds));
                if (ExtractFromB.HasChanges)
                {
                    stats.SizeInBytes += ExtractFromB.SizeInBytes;
                    callback("A) Import Changes");
                    swE.Restart();
                    try
                    {
                        A.ImportChangeSetFromFileSync(ExtractFromB.ChangeSetFilename);
                    }catch(HistoryMissingException)
                    {
                        retrycount++;
                        if(retrycount>2) throw;
                        continue;
                    }

                    swE.Stop();
                    callback(string.Format("Import Elapsed: {0}", swE.Elapsed.TotalSeconds));
                }
                break;
            }
            sw.Stop();
            callback(string.Format("Total Elapsed: {0}", sw.Elapsed.TotalSeconds));
            stats.Duration = sw.Elapsed;
            return stats;
        }


        /// <summary>
        /// One direction, single attempt: FromA's server number goes into ToB's request, which
        /// FromA then answers. A HistoryMissingException from the import propagates, the file is
        /// not deleted, and progress is written to the console.
        /// </summary>
        public static SyncStats SyncOneWay(
            LocalReplicationNode FromA,
            LocalReplicationNode ToB)
        {
            var stats = new SyncStats();
            Stopwatch sw = new Stopwatch();
            sw.Start();

            var ServerNoB = FromA.GetServerNoSync();
            System.Console.WriteLine("Prepare Request");
            var reqA = ToB.GetReplicationRequestSync(ServerNoB);

            System.Console.WriteLine("Extract Changes");
            var ExtractFromA = FromA.GetChangeSetAsFileSync(reqA);
            if (ExtractFromA.HasChanges)
            {
                stats.SizeInBytes += ExtractFromA.SizeInBytes;
                System.Console.WriteLine("Import Changes ");
                ToB.ImportChangeSetFromFileSync(ExtractFromA.ChangeSetFilename);

            }

            sw.Stop();
            stats.Duration = sw.Elapsed;
            return stats;
        }
    }
}
