/*
 * Flat record keyed by ClientID with three numbered slots, each a nullable enable flag paired with
 * a nullable time.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class WarmupTimeDO
	{
        public long ClientID { get; set; }
        public bool? Enable1 { get; set; }
        public bool? Enable2 { get; set; }
        public bool? Enable3 { get; set; }
        public DateTime? Time1 { get; set; }
        public DateTime? Time2 { get; set; }
        public DateTime? Time3 { get; set; }
	}
}
