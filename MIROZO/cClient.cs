/*
 * Defines a serializable MIROZO client that adds no members of its own and passes both
 * constructors straight to the base client.
 */
using System;
using System.Xml.Serialization;
using PlusBusiCommon;
using PlusCommon;

namespace MIROZO
{
    /// <summary>
    /// The XmlType name fixes how this subclass is named when serialized to XML.
    /// </summary>
    [Serializable, XmlType("MIROZO.cClient")]
    public class cClient : PlusBusi.cClient
    {
        public cClient() : base()
        {

        }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {

        }
    }
}
