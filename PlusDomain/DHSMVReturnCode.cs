/*
 * Serializable return-code row keyed by a short; DHSMVReport refers to it through
 * DHSMVReturnCodeID.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class DHSMVReturnCodeDO
    {
        public short DHSMVReturnCodeID { get; set; }
        public string Description { get; set; }
    }

    public class DHSMVReturnCode : DHSMVReturnCodeDO
    {
    }
}
