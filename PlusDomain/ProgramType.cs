/*
 * Extends ProgramTypeDO with Language, Leads, WebUser and ProgramTypeDefaults references, and adds
 * a Monitoring constant for comparing program types.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class ProgramType : ProgramTypeDO
    {
        /// <summary>The monitoring program, as the invoice forms compare ProgramTypeID with it.</summary>
        public const PlusDomain.ProgramTypeID Monitoring = PlusDomain.ProgramTypeID.Monitoring;

        /// <summary>
        /// Starts all four collections as empty lists.
        /// </summary>
        public ProgramType()
        {
            this.Leads = new List<Lead>();
            this.ProgramTypeDefaults = new List<ProgramTypeDefault>();
            this.ProgramTypeJurisdictionXrefs = new List<ProgramTypeJurisdictionXref>();
            this.StatePrograms = new List<StateProgram>();
        }
    
        public virtual Language Language { get; set; }
        public virtual ICollection<Lead> Leads { get; set; }
        /// <summary>
        /// WebUser and WebUser1 are separate references of the same type.
        /// </summary>
        public virtual WebUser WebUser { get; set; }
        public virtual WebUser WebUser1 { get; set; }
        public virtual ICollection<ProgramTypeDefault> ProgramTypeDefaults { get; set; }
        public virtual ICollection<ProgramTypeJurisdictionXref> ProgramTypeJurisdictionXrefs { get; set; }
        public virtual ICollection<StateProgram> StatePrograms { get; set; }
    }
}
