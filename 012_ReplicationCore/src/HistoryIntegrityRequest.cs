/*
 * Two request types on RequestBase: one adds nothing, the other adds a single point in time.
 */
using System;

namespace ReplicationCore
{
    public class HistoryIntegrityRequest : RequestBase
    {

    }

    public class HistoryIntegrityTableCountRequest : RequestBase
    {
        public DateTimeOffset AtInstant { get; set; }

    }
}
