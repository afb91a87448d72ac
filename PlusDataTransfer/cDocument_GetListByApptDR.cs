/*
 * Extends cReport_ListDR with a copy count, a force-print flag, and client and technician
 * completion flags with their dates.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cDocument_GetListByApptDR : cReport_ListDR
    {
        /// <summary>
        /// byte, so the copy count ranges from 0 to 255.
        /// </summary>
        public byte Copies { get; set; }
        public bool ForcePrint { get; set; }
        public bool ClientCompleted { get; set; }
        public DateTime ClientCompletedDate { get; set; }
        public bool TechCompleted { get; set; }
        public DateTime TechCompletedDate { get; set; }
    }
}
