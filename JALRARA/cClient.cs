using System;
using System.Xml.Serialization;

using PlusBusi;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace JALRARA
{
    /// <summary>
    /// Client business object class.
    /// </summary>
    /// <example>
    /// cClient is used to retrieve client data and determine which actions/operations for the
    /// client are allowed based upon the state of the data.
    /// </example>
    [Serializable()]
    [XmlType("JALRARA.cClient")]
    public class cClient : PlusBusi.cClient
    {
        #region constructor

        /// <summary>
        /// Default constructor.
        /// </summary>
        public cClient()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the cClient class.
        /// </summary>
        /// <param name="oJurInfo">
        /// The jurisdictional context the current instance is operating in.
        /// </param>
        /// <param name="oConfigInfo">Information used to configure the current instance.
        /// </param>
        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {
        }

        #endregion

        #region public methods

        /// <summary>
        /// Loads the set of fields to require for Client.
        /// </summary>
        /// <example>
        /// Business classes will contain default definitions of which fields are required
        /// for various operations. Projects should override this method to restrict
        /// customize which fields are required to more closely match the way PLUS is used.
        /// 
        /// If using SetRequireField in an override of this method, be sure to call the
        /// base.LoadRequiredClientFields to populate the field list with the default
        /// requirements before changing the requirement.
        /// </example>
        public override void LoadRequiredClientFields()
        {
            // Defaults load first, and the two settings below then adjust that list.
            base.LoadRequiredClientFields();
            SetRequiredField("Sex", true);
            // County is required here by its ID only; the same class releases both County and
            // CountyID for service clients.
            SetRequiredField("CountyID", true);
        }


        /// <summary>
        /// Loads the set of fields to require for ServiceClient.
        /// </summary>
        /// <example>
        /// Business classes will contain default definitions of which fields are required
        /// for various operations. Projects should override this method to restrict
        /// customize which fields are required to more closely match the way PLUS is used.
        /// 
        /// If using SetRequireField in an override of this method, be sure to call the
        /// base.LoadRequiredServiceClientFields to populate the field list with the default
        /// requirements before changing the requirement.
        /// </example>
        public override void LoadRequiredServiceClientFields()
        {
            // Defaults load first, so the project settings that follow take effect on top of them
            // instead of being replaced by them.
            base.LoadRequiredServiceClientFields();
            // Sex stays required for service clients even though county does not.
            SetRequiredField("Sex", true);

            // Not used
            SetRequiredFieldNot("County");
            // Both the name and the ID form are cleared, so no county key stays required for
            // service clients, even though client records in this class require CountyID.
            SetRequiredFieldNot("CountyID");
        }

        #endregion
    }
}
