/*
 * An ID and description pair for one DL status type.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cDLStatusType
    {
        public int ID { get; set; }
        public string Description { get; set; }
    }
}
