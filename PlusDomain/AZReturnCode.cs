/*
 * Lookup row that pairs a return code with its reason and next action.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class AZReturnCodeDO
    {
        public short AZReturnCodeID { get; set; }
        public string Reason { get; set; }
        public string NextAction { get; set; }
    }

    public class AZReturnCode : AZReturnCodeDO
    {
    }
}
