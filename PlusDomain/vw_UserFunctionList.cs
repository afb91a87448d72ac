/*
 * A serializable pairing of a WebUserID with a SecurityFunctionID; the subclass adds an
 * overridable SecurityFunction object reference.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class vw_UserFunctionListDO
    {
        public int WebUserID { get; set; }
        public int SecurityFunctionID { get; set; }
    }

    public class vw_UserFunctionList : vw_UserFunctionListDO
    {
        public virtual SecurityFunction SecurityFunction { get; set; }
    }
}
