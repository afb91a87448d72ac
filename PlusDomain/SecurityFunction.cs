/*
 * A serializable flat record of a security function; the subclass adds an overridable
 * SecurityModule object reference beside the SecurityModuleID number.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class SecurityFunctionDO
    {
        public int SecurityFunctionID { get; set; }
        public int SecurityModuleID { get; set; }
        public string ShortCode { get; set; }
    }

    public class SecurityFunction : SecurityFunctionDO
    {
        public virtual SecurityModule SecurityModule { get; set; }
    }
}
