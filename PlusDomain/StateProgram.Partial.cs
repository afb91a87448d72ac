/*
 * Declares a state program row pairing ConvictionStateID with a program type, an IsDefault flag
 * and audit columns. The entity adds ProgramType and Region links.
 */
namespace PlusDomain
{
    using System;

    [Serializable]
    public class StateProgramDO
    {
        public int StateProgramID { get; set; }

        public int ConvictionStateID { get; set; }

        public int ProgramTypeID { get; set; }

        public bool IsDefault { get; set; }

        public int AddBy { get; set; }

        public DateTime AddDT { get; set; }

        public int ModBy { get; set; }

        public DateTime ModDT { get; set; }
    }

    public class StateProgram : StateProgramDO
    {
        // Referenced Tables
        public virtual ProgramType ProgramType { get; set; }

        public virtual Region Region { get; set; }

        public virtual WebUser WebUser { get; set; }

        /// <summary>
        /// A second WebUser link, kept apart from WebUser so each follows its own key.
        /// </summary>
        public virtual WebUser WebUser1 { get; set; }
    }
}
