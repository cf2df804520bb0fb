/*
 * Adds a single rehash flag to RequestBase's server and database identifiers.
 */
using System.Diagnostics.CodeAnalysis;

namespace ReplicationCore
{
    public class RepairRequest : RequestBase
    {
		public bool rehash { get; set; }
	}
}
