using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientWarmupTimesDR
    {
        public bool WarmEnable1 { get; set; }
        public bool WarmEnable2 { get; set; }
        public bool WarmEnable3 { get; set; }
        public int WarmTime1 { get; set; }
        public int WarmTime2 { get; set; }
        public int WarmTime3 { get; set; }
    }
}
