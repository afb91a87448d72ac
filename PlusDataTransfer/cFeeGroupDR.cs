/*
 * A fee group's ID, group type ID and description.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cFeeGroupDR
    {
        public int FeeGroupId { get; set; }
        public int FeeGroupTypeId { get; set; }
        public string Description { get; set; }
    }
}
