using System;
using System.Threading;

namespace PlusClientData {
    public static class WSUtils {
        /// <summary>Runs a web call, retrying after a pause while it throws; false once all tries failed.</summary>
        public static bool WSRetry(Action oCall, int iRetries, int iDelayMs) {
            for (int i = 0; i < iRetries; i++) {
                try {
                    oCall();
                    return true;
                } catch (Exception) {
                    if (i < iRetries - 1) Thread.Sleep(iDelayMs);
                }
            }
            return false;
        }
    }
}
