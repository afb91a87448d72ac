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
    /// ClientEnroll business object class.
    /// </summary>
    /// <example>
    /// cClientEnroll validates and inserts the new data into the respective records.
    /// </example>
    [Serializable()]
    [XmlType("JALRARA.cClientEnroll")]
    public class cClientEnroll : PlusBusi.cClientEnroll
    {
        #region constructor

        /// <summary>
        /// Default constructor.
        /// </summary>
        public cClientEnroll()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the cClientEnroll class.
        /// </summary>
        /// <param name="oJurInfo">
        /// The jurisdictional context the current instance is operating in.
        /// </param>
        /// <param name="oConfigInfo">Information used to configure the current instance.
        /// </param>
        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {
        }

        #endregion

        #region public methods

        /// <summary>
        /// Loads the set of fields to require for Client Enrollment.
        /// </summary>
        /// <example>
        /// Business classes will contain default definitions of which fields are required
        /// for various operations. Projects should override this method to restrict
        /// customize which fields are required to more closely match the way PLUS is used.
        /// 
        /// If using SetRequireField in an override of this method, be sure to call the
        /// base.LoadRequiredClientEnrollFields to populate the field list with the default
        /// requirements before changing the requirement.
        /// </example>
        public override void LoadRequiredClientEnrollFields()
        {
            // The base call has to come first: it fills the field list with the default
            // requirements, and a setting made before it could be replaced when the defaults load.
            base.LoadRequiredClientEnrollFields();
            // County is the only change for enrollments; sex keeps whatever the base defaults say,
            // unlike the client record in cClient.
            SetRequiredField("CountyID", true);
        }

        #endregion
    }
}
