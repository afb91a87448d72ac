/*
 * Declares a fee group. FeeGroupDO holds the stored columns, including LocationID, Active and
 * Available flags and a type id. FeeGroup adds navigation properties. The constructor creates its
 * three collections empty, so a new instance can be enumerated or filled without null checks.
 */
namespace PlusDomain
{
    using System;
    using System.Collections.Generic;

    [Serializable]
    public class FeeGroupDO
    {
        public int FeeGroupID { get; set; }

        public int LocationID { get; set; }

        public string Description { get; set; }

        public int AddBy { get; set; }

        public DateTime AddDT { get; set; }

        public int ModBy { get; set; }

        public DateTime ModDT { get; set; }

        public int? OldFeeGroupID { get; set; }

        public bool Active { get; set; }

        public bool Available { get; set; }

        public int FeeGroupTypeID { get; set; }

        public bool? DirectPayEnabled { get; set; }
    }

    public class FeeGroup : FeeGroupDO
    {
        public FeeGroup()
        {
            this.Fees = new List<Fee>();
            this.Locations = new List<Location>();
            this.ProgramTypeDefaults = new List<ProgramTypeDefault>();
        }

        // Referenced Tables
        public virtual ICollection<Fee> Fees { get; set; }

        public virtual WebUser WebUser { get; set; }

        public virtual FeeGroupType FeeGroupType { get; set; }

        /// <summary>
        /// Location is the single location this group points to. Locations, under the referenced-by
        /// heading, is the set of locations pointing back at it.
        /// </summary>
        public virtual Location Location { get; set; }

        /// <summary>
        /// A second WebUser link, kept apart from WebUser so each follows its own key.
        /// </summary>
        public virtual WebUser WebUser1 { get; set; }

        // Referenced-By Tables
        public virtual ICollection<Location> Locations { get; set; }

        public virtual ICollection<ProgramTypeDefault> ProgramTypeDefaults { get; set; }
    }
}
