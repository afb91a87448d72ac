/*
 * Reads a client's stored payment cards for the jurisdiction; the lookup is handed to
 * cRecurringPaymentCardMgr, built from this object's configuration and the jurisdiction's
 * connection string.
 */
using System.Collections.Generic;
using PlusBusiCommon;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;

namespace PlusBusi
{
    /// <summary>A client's stored payment cards (auto-bill).</summary>
    public class cRecurringPaymentCard : cPlusBusiBase
    {
        public cRecurringPaymentCard() { }

        public cRecurringPaymentCard(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public List<cRecurringPaymentCardObj> GetClientCards(long lClientID)
        {
            // A new manager is built on each call from the current configuration and jurisdiction
            // connection, so nothing is kept between calls.
            return new cRecurringPaymentCardMgr(ConfigInfo(), GetConnectionStringJur()).GetClientCards(lClientID);
        }
    }
}
