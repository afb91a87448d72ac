/*
 * Serializable module fields: an id, a short code and a description.
 */
namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;

    [Serializable]
    public partial class SecurityModuleDO
    {
        /// <summary>
        /// Keeps a parameterless constructor available even if another partial part declares one.
        /// </summary>
        public SecurityModuleDO()
        {
        }

        public int ModuleID { get; set; }
        public string ShortCode { get; set; }
        public string Description { get; set; }
    }
}
