/*
 * Describes a brand as an ID, a code string and a description, and extends it into a Brand entity.
 * The entity links a brand to its models, unit types, enrollees, search clients, web service call
 * logs and web users. The constructor starts all six collections empty, so callers can add to them
 * at once.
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
    public class BrandDO
    {
        #region Public Properties

        public int BrandID { get; set; }
        public string BrandChar { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class Brand : BrandDO
    {
        public Brand() : base()
        {
            this.Models = new List<Model>();
            this.UnitTypes = new List<UnitType>();
            this.Enrollees = new List<Enrollee>();
            this.SearchClients = new List<SearchClient>();
            this.WebServiceCallLogs = new List<WebServiceCallLog>();
            this.WebUsers = new List<WebUser>();
        }
        /// <summary>
        /// Each collection is virtual and settable, so it can be replaced or overridden in a
        /// derived type. None is null after construction.
        /// </summary>
        public virtual ICollection<Model> Models { get; set; }
        public virtual ICollection<UnitType> UnitTypes { get; set; }
        public virtual ICollection<Enrollee> Enrollees { get; set; }
        public virtual ICollection<SearchClient> SearchClients { get; set; }
        public virtual ICollection<WebServiceCallLog> WebServiceCallLogs { get; set; }
        public virtual ICollection<WebUser> WebUsers { get; set; }
    }
}
