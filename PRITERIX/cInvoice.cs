/*
 * Adds batch-fee handling to the base invoice. For a new invoice (ID 0), LoadInvoice asks
 * cNMReportMgr whether the vehicle is at its anniversary and stores the answer in Anniversary.
 * PopulateDetail passes the batch-fee service to the base as ignored, adjusts each row's quantity,
 * and adds a detail item for a batch-fee row only when Anniversary is true.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using PlusCommon;
using PlusDataMgr;
using PlusBusiCommon;
using PlusBusi;
using PlusDataTransfer;
using PlusDomain;

namespace PRITERIX
{
    [XmlType("PRITERIX.cInvoice")]
    [Serializable()]
    public class cInvoice : PlusBusi.cInvoice
    {
        public cInvoice()
          : base()
        {

        }

        public cInvoice(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
          : base(oJurInfo, oConfigInfo)
        {

        }
        
        /// <summary>
        /// PLUS-1586 loads and pairs down invoice data
        /// </summary>
        public override void PopulateDetail(List<cInvoiceDetailDR> oDetailColl, List<ServiceID> colServicesToIgnore = null)
        {
            if (colServicesToIgnore == null)
                colServicesToIgnore = new List<ServiceID>();
            // When the caller passes a list, it is changed in place and still holds this entry
            // after the call.
            colServicesToIgnore.Add(ServiceID.NMServiceBatchFee);

            base.PopulateDetail(oDetailColl, colServicesToIgnore);

            foreach (cInvoiceDetailDR oDetailDR in oDetailColl)
            {
                short iQty = oDetailDR.Qty;
                // Qty is a short passed by ref, so it is copied out and written back to the row;
                // PopulateDetailQty receives the row's service, its fee service and this invoice's
                // jurisdiction.
                PopulateDetailQty((ServiceID)oDetailDR.ServiceID, GetJurisdictionID(), ref iQty, (ServiceID)oDetailDR.FeeServiceID);
                oDetailDR.Qty = iQty;
                switch ((ServiceID)oDetailDR.FeeServiceID)
                {
                    // puke- hack to add batch fee on anniversary
                    case ServiceID.NMServiceBatchFee:
                        // The switch keys on FeeServiceID, not ServiceID. Anniversary is read
                        // here, so it only has an effect if it was set before this method runs.
                        if (cNull.ToSysBoolean(Anniversary))
                            DetailItems.Add(new cInvoiceDetail(oDetailDR));
                        break;
                }
            }
        }

        /// <summary>
        /// PLUS-1586 gets info on if it's vehicle's anniversary (for batch fee)
        /// </summary>
        public bool GetNMIsAnniversary(long iVehicleID)
        {
            cNMReportMgr oMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
            return oMgr.GetNMIsAnniversary(iVehicleID);
        }

        /// <summary>
        /// PLUS-1586 initializes for new invoices
        /// </summary>
        public override void LoadInvoice(int iInvoiceID, int iApptID = 0, LocationID iLocationID = 0, long iVehicleID = 0, ServiceID iServiceID = 0, long iClientID = 0)
        {
            base.LoadInvoice(iInvoiceID, iApptID, iLocationID, iVehicleID, iServiceID, iClientID);
            // Only a new invoice gets Anniversary set; a loaded invoice keeps whatever value the
            // base load leaves.
            if (0 == iInvoiceID)        // new invoice
            {
                IRepositoryJur iRepo = RepoJur();
                // The lookup is skipped when there is no repository or no database, and
                // Anniversary is then left unchanged.
                if (null != iRepo && null != iRepo.GetDatabase())
                    Anniversary = GetNMIsAnniversary(cNull.ToSysInt64(VehicleID));
            }
        }
    }
}
