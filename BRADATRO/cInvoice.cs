using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using PlusCommon;
using PlusDataTransfer;
using PlusRepository;
using PlusDomain;
using PlusDomain.Context;
using PlusDomain.PublicDomain;

namespace BRADATRO
{
    [Serializable]
    [System.Xml.Serialization.XmlType("BRADATRO.cInvoice")]
    public class cInvoice : PlusBusi.cInvoice
    {
        public cInvoice() { }

        public cInvoice(PlusBusiCommon.cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>
        /// Populate the Detail section of the invoice
        /// </summary>
        public override void PopulateDetail(List<cInvoiceDetailDR> oDetailColl, List<ServiceID> colServicesToIgnore = null)
        {
            // May be passed in with some service ids, so keep those
            if (colServicesToIgnore == null)
                colServicesToIgnore = new List<ServiceID>();

            // Add NIIL services to removal list
            colServicesToIgnore.Add(ServiceID.NII_Medicaid);
            // The caller's list is modified in place, so after this call it also holds the three
            // NII service ids.
            colServicesToIgnore.Add(ServiceID.NII_TANF);
            colServicesToIgnore.Add(ServiceID.NII_Combined);

            // Populate FEE SECTION
            base.PopulateDetail(oDetailColl, colServicesToIgnore);

            // Get the rest of the data for any revenue based services on the DT
            foreach (cInvoiceDetailDR oRow in oDetailColl)
            {
                // Qty is copied into a local because a property cannot be passed by ref; the
                // recomputed value is written back to the row.
                short intQty = oRow.Qty;
                PopulateDetailQty((ServiceID)oRow.ServiceID, GetJurisdictionID(), ref intQty, (ServiceID)oRow.FeeServiceID);
                oRow.Qty = intQty;

                // Only the three NII fees removed above are added back, and only after their
                // quantity is set.
                switch ((ServiceID)oRow.FeeServiceID)
                {
                    case ServiceID.NII_Medicaid:
                    case ServiceID.NII_TANF:
                    case ServiceID.NII_Combined:
                        // Adds the fee back only when the client is not indigent and the program
                        // type is 6; a null ProgramTypeID maps to -1, which never matches 6.
                        if (!cNull.ToSysBoolean(this.Indigent) && cNull.ToSysInt32(this.ProgramTypeID,-1) == 6)
                            DetailItems.Add(new cInvoiceDetail(oRow));
                        break;
                }
            }
        }

    }
}
