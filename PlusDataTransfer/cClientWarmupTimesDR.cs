/*
 * Three warm-up slots, each a flag paired by number with a time: WarmEnable1 goes with WarmTime1,
 * and so on.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientWarmupTimesDR
    {
        public bool WarmEnable1 { get; set; }
        public bool WarmEnable2 { get; set; }
        public bool WarmEnable3 { get; set; }
        public DateTime WarmTime1 { get; set; }
        public DateTime WarmTime2 { get; set; }
        public DateTime WarmTime3 { get; set; }
    }
}
