using System;
using System.Threading;

namespace PlusDeviceHandler
{
    public static class Utils
    {
        /// <summary>
        /// Calls fn (with the attempts left, counting down to 1) until it returns true, at most iAttempts times,
        /// waiting iDelayMs between tries (by default 3 tries without a wait). True when a try succeeded; an
        /// exception counts as a failed try.
        /// </summary>
        public static bool Retry(Func<int, bool> fn, int iAttempts = 3, int iDelayMs = 0)
        {
            for (int left = iAttempts; left > 0; left--)
            {
                try
                {
                    if (fn(left))
                        return true;
                }
                catch (Exception) { }
                if (left > 1 && iDelayMs > 0)
                    Thread.Sleep(iDelayMs);
            }
            return false;
        }

        /// <summary>The JSON the handler keeps in the unit's software flex field: the serials the unit was serviced with, the recall flag.</summary>
        public class FlexField
        {
            public bool ForceRecall { get; set; }
            public string SerialNumberHandset { get; set; }
            public string SerialNumberRelay { get; set; }
            public string SerialNumberCamera { get; set; }
        }
    }
}
