/*
 * Declares a security module row with an id, short code and description. It also holds the
 * SecurityFunctions referring to it, which the constructor starts as an empty list.
 */
using System;
using System.Collections.Generic;

namespace PlusDomain.Manu
{
    [Serializable]
    public class SecurityModuleDO
    {
        public int ModuleID { get; set; }

        public string ShortCode { get; set; }

        public string Description { get; set; }
    }

    public class SecurityModule : SecurityModuleDO
    {
        public SecurityModule()
        {
            this.SecurityFunctions = new List<SecurityFunction>();
        }

        // Referenced-By Tables
        public virtual ICollection<SecurityFunction> SecurityFunctions { get; set; }
    }
}
