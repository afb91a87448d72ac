/*
 * Extends the base invoice so that certain services can be paid from a client's grant enrollments.
 * UpdateTotals adds up the grant-eligible detail lines, caps that sum at the available balance,
 * and keeps the first grant-type entry in Payments in step with it. SaveInvoice draws the
 * enrollments down only after a successful base save. GrantBalance and GrantTotalPaymentAmount
 * carry state between these methods. The balance comes from the repository when a database is
 * reachable, and otherwise from the snapshot or from earlier totals.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Xml.Serialization;
using System.Data.SqlClient;

using PlusCommon;
using PlusDataTransfer;
using PlusDomain;
using PlusBusi;
using PlusBusiCommon;
using PlusResource;


namespace SELTEZA
{
    ///<summary>Invoice with grant payment support.</summary> 
    [Serializable]
    [XmlType("SELTEZA.cInvoice")]
    public class cInvoice : PlusBusi.cInvoice
    {
        ///<summary>Grant Payment Type</summary>
        public const string s_sGrantPaymentType = "Lakeside Grant";
        
        /// <summary>
        /// Built lazily on the first UpdateTotals call and shared by all instances. Only detail
        /// lines whose service is in this list count toward the grant.
        /// </summary>
        private static List<ServiceID> sm_Services;

        ///<summary>Remaining grant balance.</summary>
        public decimal GrantBalance;

        ///<summary>Amount paid by the grant on this invoice.</summary>
        public decimal GrantTotalPaymentAmount;
        
        ///<summary>Zero-param constructor.</summary>
        public cInvoice()
        {
        }

        ///<summary>Two-param constructor calls the 2-param base constructor.</summary>
        public cInvoice(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>Payment Type ID</summary>
        public PaymentTypeID GrantPaymentTypeID
        {
            // Fixed value used to find the grant payment among Payments, and to type the new
            // payment when one is created.
            get { return PaymentTypeID.PLUSGRANT; }
        }

        ///<summary>Indicates whether this invoice has grant info.</summary>
        public bool HasGrantInfo()
        {
            // False when both values are zero or negative.
            return (GrantTotalPaymentAmount > 0) || (GrantBalance > 0);
        }

        /// <summary>Enhanced to copy the grant balance from the snapshot.</summary>
        public override void SetupInvoiceViaApp(cOfflineSnapshotDR oSnapshotVehicle)
        {
            GrantBalance = oSnapshotVehicle.JurSpecD2;
            base.SetupInvoiceViaApp(oSnapshotVehicle);
        }

        ///<summary>Gets the client's remaining grant balance.</summary>     
        public decimal GetMNClientGrantBalance(long iClientID)
        {
            // Only enrollments with a positive remaining amount are summed. A client with no such
            // enrollments gets 0, because the sum of an empty sequence is zero.
            return RepoJur().MNClientGrantEnrolls
                .Where(x => x.ClientID == iClientID && x.GrantAmountRemaining > 0)
                .Select(x => x.GrantAmountRemaining)
                .Sum();
        }

        ///<summary>Applies a grant payment to the client's grant enrollments.</summary>     
        public decimal UpdateMNClientGrantBalance(long iClientID, decimal nGrantPaymentAmount)
        {
            // Enrollments are consumed in the order the query returns them. For example, with 30
            // and 50 remaining and a payment of 40, the first drops to 0 and the payment to 10.
            // The second then becomes 40, and 40 is returned.
            List<MNClientGrantEnroll> oGrantList = RepoJur().MNClientGrantEnrolls.Where(x => x.ClientID == iClientID && x.GrantAmountRemaining > 0).ToList();
            foreach (MNClientGrantEnroll oGrantEnroll in oGrantList)
            {
                if (oGrantEnroll.GrantAmountRemaining >= nGrantPaymentAmount)
                {
                    oGrantEnroll.GrantAmountRemaining -= nGrantPaymentAmount;
                    nGrantPaymentAmount = 0;
                    break;
                }
                else
                {
                    nGrantPaymentAmount -= oGrantEnroll.GrantAmountRemaining;
                    oGrantEnroll.GrantAmountRemaining = 0;
                }
            }

            // Persists the changed remaining amounts through the repository context.
            RepoJur().SaveChanges();

            if (nGrantPaymentAmount > 0)
            {
               // A negative result reports the shortfall. For example, 30 remaining in total
               // against a payment of 40 returns -10.
               return -nGrantPaymentAmount;
            }
            else
            {
               // Otherwise returns the total still remaining across the enrollments that were
               // loaded. DefaultIfEmpty yields 0 when no enrollment had a balance and the payment
               // was 0.
               return oGrantList.Select(x => x.GrantAmountRemaining).DefaultIfEmpty(0).Sum();
            }
        }

        /// <summary>Calculates the grant payment and the totals.</summary>
        public override void UpdateTotals()
        {
            if (sm_Services == null)
            {
                sm_Services = new List<ServiceID>();
                sm_Services.Add(ServiceID.OH_TITLE);
                sm_Services.Add(ServiceID.VehicleSearch);
                sm_Services.Add(ServiceID.OH_ADMINFEE);
                sm_Services.Add(ServiceID.OHTITLEVOID);
                sm_Services.Add(ServiceID.OHDUPLICATE);
                sm_Services.Add(ServiceID.OH_NONUSEPERMIT);
                sm_Services.Add(ServiceID.OH_FLOATVERIFY);
                sm_Services.Add(ServiceID.MN_MVDTITLEFEE);
                sm_Services.Add(ServiceID.MN_MVDTITLEADM);
            }

            // With a database, the balance is reloaded from the enrollments. Without one, the
            // amount applied last time is added back, so repeated recalculation does not deduct it
            // twice.
            if ((RepoJur() != null) && (RepoJur().GetDatabase() != null))
            {
                GrantBalance = GetMNClientGrantBalance(cNull.ToSysInt64(ClientID));
            }
            else
            {
                GrantBalance += GrantTotalPaymentAmount;
            }


            GrantTotalPaymentAmount = 0;
            foreach (cInvoiceDetail oID in DetailItems)
            {
                // Uses -1 as the fallback for ServiceID, and that value is not in the list, so
                // such lines are skipped.
                if (sm_Services.Contains((ServiceID)cNull.ToSysInt32(oID.ServiceID, -1)))
                {
                    // Each line total is rounded before it is added.
                    GrantTotalPaymentAmount += (cFormatter.RoundCurrency(cNull.ToSysDecimal(oID.LineTotal)));
                }
            }

            // Caps the grant at what is available. For example, eligible 120 with balance 100
            // gives a payment of 100 and a balance of 0. Eligible 60 leaves a balance of 40.
            if (GrantTotalPaymentAmount >= GrantBalance)
            {
                GrantTotalPaymentAmount = GrantBalance;
                GrantBalance = 0;
            }
            else
            {
                GrantBalance -= GrantTotalPaymentAmount;
            }

            UpdateTotalsInt();

            //Leverage auto-update of cPayment to log grant usage.
            cPayment oPayment = Payments.FirstOrDefault(x => cNull.ToSysInt32(x.PaymentTypeID, -1) == (int)GrantPaymentTypeID);
            // If there is no grant payment and the amount is positive, one is added. An existing
            // payment takes the new amount, or is removed when the amount is zero.
            if (oPayment == null)
            {
                if (GrantTotalPaymentAmount > 0)
                {
                    oPayment = new cPayment();
                    // An ID of -1 marks the payment as unsaved. SaveInvoice treats only IDs above
                    // 0 as already drawn down.
                    oPayment.PaymentID = -1;
                    oPayment.Amt = GrantTotalPaymentAmount;
                    oPayment.Description = s_sGrantPaymentType;
                    oPayment.PaymentTypeID = (int)GrantPaymentTypeID;
                    oPayment.RefNo = "";
                    oPayment.PaymentDT = System.DateTime.Now;
                    // Links the payment to the invoice only when the invoice has a positive ID.
                    oPayment.InvoiceID = (cNull.ToSysInt32(InvoiceID, -1) > 0)
                                                ? InvoiceID
                                                : null;
                    Payments.Add(oPayment);
                }
            }
            else if (GrantTotalPaymentAmount > 0)
            {
                oPayment.Amt = GrantTotalPaymentAmount;
            }
            else
            {
                Payments.Remove(oPayment);
            }

            UpdateTotalsEvent();
        }

        /// <summary>Save and process payments.</summary>
        public override List<cValidationErrorMulti> SaveInvoice(WebUserID AuditID, bool bAutoCreateAppointment, DateTime? dtVehiclePTD = null)
        {
            // Grant balances are drawn down only after the base save reports no errors, so a
            // failed save leaves the enrollments untouched.
            // A grant payment that already has a stored ID was drawn down when it was first saved.
            cPayment oPriorGrant = Payments.FirstOrDefault(x => cNull.ToSysInt32(x.PaymentTypeID, -1) == (int)GrantPaymentTypeID);
            // Checked before the base save, so a grant payment that first gets an ID during this
            // save is still treated as new and drawn down.
            bool bGrantAlreadySaved = (oPriorGrant != null) && (cNull.ToSysInt32(oPriorGrant.PaymentID, -1) > 0);

            List<cValidationErrorMulti> oErrors = base.SaveInvoice(AuditID, bAutoCreateAppointment, dtVehiclePTD);
            if (oErrors.Count > 0) return oErrors;

            cPayment oPayment = Payments.FirstOrDefault(x => cNull.ToSysInt32(x.PaymentTypeID, -1) == (int)GrantPaymentTypeID);
            if (oPayment != null && !bGrantAlreadySaved)
            {
                if ((RepoJur() != null) && (RepoJur().GetDatabase() != null))
                {
                    GrantTotalPaymentAmount = cNull.ToSysDecimal(oPayment.Amt);
                    // Draws down the payment's own amount. A negative result means the enrollments
                    // ran short, and it is clamped to 0 on the next line.
                    GrantBalance = UpdateMNClientGrantBalance(cNull.ToSysInt64(ClientID), GrantTotalPaymentAmount);
                    if (GrantBalance < 0) GrantBalance = 0;
                }
            }

            return oErrors;
        }
    }
}
