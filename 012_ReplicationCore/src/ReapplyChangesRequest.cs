/*
 * Adds an all-history flag and a ToFix map from strings to string lists, which starts empty.
 */
using System.Collections.Generic;

namespace ReplicationCore
{
    public class ReapplyChangesRequest : RequestBase
    {
        public bool ReapplyAllHistory { get; set; }
        public Dictionary<string, List<string>> ToFix { get; set; } = new Dictionary<string, List<string>>();
    }
}
