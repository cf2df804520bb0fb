/*
 * Holds a database's identity, its current time, a server number and a request ID, plus last
 * received changes keyed by string, which starts as an empty dictionary.
 */
using System;
using System.Collections.Generic;

namespace ReplicationCore
{
    public class MasterStateResponse : ResponseBase
    {
        public string DatabaseID { get; set; }
        public DateTimeOffset CurrentTime { get; set; }
        public Dictionary<string,ReplicationRequest.LastChange> LastReceivedChanges { get; set;} = new Dictionary<string, ReplicationRequest.LastChange>();

        public string RequestID { get; set; }
        public int serverno { get; set; }

    }
}
