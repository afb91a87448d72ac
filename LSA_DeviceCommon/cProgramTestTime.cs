using System;

namespace LSA_DeviceCommon
{
    /// <summary>A programmed (or, with IsRandom, random) test window of a client's options.</summary>
    public class cProgramTestTime
    {
        public bool Enable { get; set; }
        public bool IsRandom { get; set; }
        public DateTime ProgramTime { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
        /// <summary>Minutes the test stays open.</summary>
        public int Window { get; set; }
        /// <summary>Day bits: 1 Sunday ... 64 Saturday, 128 every day.</summary>
        public int Days { get; set; }
        public bool NoPrompt { get; set; }
    }
}
