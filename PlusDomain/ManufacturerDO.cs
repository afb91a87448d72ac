/*
 * Holds a manufacturer's ID, code and description; the Manufacturer entity links the manufacturer
 * to its units.
 */
using PlusCommon;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    [Serializable]
    public class ManufacturerDO
    {
        #region Public Properties
        public int ManufacturerID { get; set; }
        public string ManufacturerChar { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class Manufacturer : ManufacturerDO
    {
        /// <summary>
        /// Starting Units as an empty list lets callers add or count units right after
        /// construction.
        /// </summary>
        public Manufacturer() : base()
        {
            this.Units = new List<Unit>();
        }
        public virtual ICollection<Unit> Units { get; set; }
    }
}
