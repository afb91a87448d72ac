/*
 * A serializable error code string with its description; the subclass adds no members.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class WIErrorCodeDO
    {
        public string WIErrorCode { get; set; }
        public string Description { get; set; }
    }

    public class WIErrorCode : WIErrorCodeDO
    {
    }
}
