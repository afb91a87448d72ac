/*
 * Saves one secure-payment record through the PlusBaseDB data context, either inserting a new row
 * or updating an existing one, and returns the record's ID. The input's SecurePaymentID decides
 * the path: zero means insert, and a positive value means look up the existing entity and
 * overwrite its fields.
 */
using System.Linq;
using PlusCommon;
using PlusDataMgr.PlusAdminContext;
using PlusDataTransfer;
using PlusDataMgr.PlusBaseContext;
using Npgsql;
using System.Data;

namespace PlusDataMgr
{
    public class cSecurePaymentMgr: cDataMgrBase
    {
        public cSecurePaymentMgr(PlusCommon.cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {

        }

		public int SaveSecurePayment(cSecurePaymentDR oSecurePayment)
		{
			int securePaymentID = 0;

			using (PlusBaseContext.PlusBaseDB db = new PlusBaseContext.PlusBaseDB(GetConnectionStringAs(true)))
			{
				PlusBaseContext.PlusSecurePayment oDBSecurePayment = new PlusSecurePayment();

				// A positive ID loads the tracked entity so that the field copies below become
				// updates. If no row matches, a detached new entity is used instead.
				if (oSecurePayment.SecurePaymentID > 0)
				{
					oDBSecurePayment = db.PlusSecurePayments.Where(s => s.SecurePaymentID == oSecurePayment.SecurePaymentID).FirstOrDefault();
					if (oDBSecurePayment == null)
						oDBSecurePayment = new PlusSecurePayment();
				}

				// Every field, including the audit columns, is copied from the input as given, so
				// the caller must supply the add and modification values.
				oDBSecurePayment.SecurePaymentID = oSecurePayment.SecurePaymentID;
				oDBSecurePayment.ClientID = oSecurePayment.ClientID;
				oDBSecurePayment.VehicleID = oSecurePayment.VehicleID;
				oDBSecurePayment.ServiceID = oSecurePayment.ServiceID;
				oDBSecurePayment.LocationID = oSecurePayment.LocationID;
				oDBSecurePayment.DayQuantity = oSecurePayment.DayQuantity;
				oDBSecurePayment.AmountDue = oSecurePayment.AmountDue;
				oDBSecurePayment.TextPhoneNumber = oSecurePayment.TextPhoneNumber;
				oDBSecurePayment.SecureLink = oSecurePayment.SecureLink;
				oDBSecurePayment.AuthCode = oSecurePayment.AuthCode;
				oDBSecurePayment.GateID = oSecurePayment.GateID;
				oDBSecurePayment.ApprovedAmount = oSecurePayment.ApprovedAmount;
				oDBSecurePayment.PaidDate = oSecurePayment.PaidDate;
				oDBSecurePayment.AddBy = oSecurePayment.AddBy;
				oDBSecurePayment.AddDate = oSecurePayment.AddDate;
				oDBSecurePayment.ModBy = oSecurePayment.ModBy;
				oDBSecurePayment.ModDate = oSecurePayment.ModDate;

				// Only ID zero queues an insert. Other entities are saved only if the context is
				// already tracking them.
				if(oSecurePayment.SecurePaymentID == 0)
					db.PlusSecurePayments.InsertOnSubmit(oDBSecurePayment);

				db.SubmitChanges();

				// The ID is read back from the entity after SubmitChanges instead of from the
				// input.
				securePaymentID = oDBSecurePayment.SecurePaymentID;
			}

			return securePaymentID;

		}
    }
}
