/*
 * Enrollment variant of the shared enrollment business object; it keeps the base behavior and only
 * adds Sex to the required enrollment fields.
 */
using System;
using System.Xml.Serialization;
using PlusCommon;
using PlusDataTransfer;
using PlusBusiCommon;
using PlusBusi;
using PlusDomain;
using PlusResource;

namespace FENNEVIK
{
    [Serializable]
    [XmlType("FENNEVIK.cClientEnroll")]
    public class cClientEnroll : PlusBusi.cClientEnroll
    {
        public cClientEnroll() : base() { }

        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>
        /// The base requirements are loaded first, then Sex is set as required on top of them.
        /// </summary>
        public override void LoadRequiredClientEnrollFields()
        {
            base.LoadRequiredClientEnrollFields();

            //Sex is always required for enrollment
            SetRequiredField("Sex", true);
        }
    }
}
