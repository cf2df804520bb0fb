/*
 * A ping request carrying the sender's UTC time, and a reply with program version, both
 * timestamps, a millisecond ping time and identifiers.
 */
using System;

namespace ReplicationCore
{
	public class NexusPingRequest
	{
		public DateTimeOffset CurrentTimeUTC { get; set; }
	}

	public class NexusPingResponse
	{
		public string ProgramVersion { get; set; }

		public DateTimeOffset CurrentTimeUTC { get; set; }

		public DateTimeOffset NexusRequestTimeUTC { get; set; }

		public int NexusPingTimeMS { get; set; }

		public string DatabaseID { get; set; }

		public string ServerUID { get; set; }
	}
}
