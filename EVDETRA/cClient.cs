/*
 * A serializable client type that reuses the PlusBusi client unchanged, since its constructors and
 * field-loading override only forward to the base class.
 */
using System;
using System.Xml.Serialization;

using PlusBusiCommon;
using PlusCommon;

namespace EVDETRA
{
	[Serializable]
	[XmlTypeAttribute("EVDETRA.cClient")]
  public class cClient : PlusBusi.cClient
  {
    #region "Constructors / Destructors"

    public cClient() : base()
    {
    }

    public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
    {
    }
    #endregion

      #region "Public Methods / Fields"
    public override void LoadGetClientFields()
    {
      base.LoadGetClientFields();
    }
    #endregion
  }
}
