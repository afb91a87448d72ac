/*
 * Serializable answer on whether a bypass is allowed, giving its interval and its text, how many
 * are allowed and used, and the conviction state.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cByPassEligibility
    {
        public bool IsAllowed { get; set; }
        public int Interval { get; set; }
        public string IntervalText { get; set; }
        public int NumAllowed { get; set; }
        public int NumUsed { get; set; }
        public string ConvictionState { get; set; }
    }
}
