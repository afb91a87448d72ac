/*
 * Serializable fields of ProgramType, with an Active flag and add and modify stamps.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class ProgramTypeDO
    {
        /// <summary>
        /// Keeps a parameterless constructor available even if another partial part declares one.
        /// </summary>
        public ProgramTypeDO()
        {
        }
    
        public int ProgramTypeID { get; set; }
        public string Description { get; set; }
        public bool Active { get; set; }
        public int LanguageID { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public System.DateTime ModDT { get; set; }
    }
}
