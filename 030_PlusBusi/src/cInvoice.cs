using System;
using System.Collections.Generic;
using System.Linq;
using PlusBusiCommon;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>
    /// An invoice: its service lines, payments and adjustments, the totals worked out from them
    /// (taxes at the location's rates), loading and saving through cInvoiceMgr.
    /// </summary>
    [Serializable]
    public class cInvoice : cPlusBusiBase
    {
        [NonSerialized]
        private cInvoiceMgr m_oDataMgr;

        public cInvoice() { }

        public cInvoice(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        /// <summary>Raised when UpdateTotals has worked the totals out anew.</summary>
        [field: NonSerialized]
        public event EventHandler TotalsUpdated;

        public object InvoiceID { get; set; }
        public object InvoiceNumber { get; set; }
        public object InvoiceDate { get; set; }
        public object AppointmentID { get; set; }
        public object ClientID { get; set; }
        public object VehicleID { get; set; }
        public object LocationID { get; set; }
        public ServiceID ServiceID { get; set; }
        public object BrandID { get; set; }
        public string SerialNumber { get; set; }
        public string ServiceDescription { get; set; }
        public object Odometer { get; set; }
        public string Note { get; set; }
        public object Void { get; set; }
        public object DaysSold { get; set; }
        public object PaidToDT { get; set; }
        public object BeginPaidToDT { get; set; }
        public object NextServiceDate { get; set; }
        public object NextMonitorDate { get; set; }
        public object NextAppointmentDT { get; set; }
        public object ProgramTypeID { get; set; }
        public object Indigent { get; set; }
        public object MonitorDiscount { get; set; }
        public object ProtPlan { get; set; }
        /// <summary>The vehicle's yearly anniversary (NM's batch fee).</summary>
        public object Anniversary { get; set; }

        public decimal NonTaxAmt { get; set; }
        public decimal TaxableAmt { get; set; }
        public decimal TotalTax { get; set; }
        public decimal SecTax { get; set; }
        public decimal InvoiceAmt { get; set; }
        public decimal PrevBal { get; set; }
        public decimal TotalPayment { get; set; }
        public decimal TotalAdjustment { get; set; }

        public cInvoiceDetailCollection DetailItems { get; set; } = new cInvoiceDetailCollection();
        public cPaymentCollection Payments { get; set; } = new cPaymentCollection();
        public cAdjustmentCollection Adjustments { get; set; } = new cAdjustmentCollection();
        /// <summary>The location's tax rates (percent); each keeps the tax it gives on this invoice.</summary>
        public List<cInvoiceTaxDR> TaxRates { get; set; } = new List<cInvoiceTaxDR>();
        /// <summary>The jurisdiction's report record to save with the invoice, if any.</summary>
        public cInvoiceReportRecordGeneric JurReportGeneric { get; set; }

        protected cInvoiceMgr DataMgr()
        {
            if (m_oDataMgr == null)
                m_oDataMgr = new cInvoiceMgr(ConfigInfo(), GetConnectionStringJur());
            return m_oDataMgr;
        }

        /// <summary>
        /// An existing invoice with its lines, or (iInvoiceID 0) a new one with the default lines of
        /// the appointment's service.
        /// </summary>
        public virtual void LoadInvoice(int iInvoiceID, int iApptID = 0, LocationID iLocationID = 0, long iVehicleID = 0, ServiceID iServiceID = 0, long iClientID = 0)
        {
            DetailItems.Clear();
            if (iInvoiceID > 0)
            {
                CopyFields(DataMgr().GetInvoice_ByInvoiceID(iInvoiceID).FirstOrDefault(), this);
                CopyFields(DataMgr().GetInvoiceServiceInfo(iInvoiceID), this);
                foreach (cInvoiceDetailDR oDR in DataMgr().GetInvoiceDetails(iInvoiceID))
                    DetailItems.Add(new cInvoiceDetail(oDR));
            }
            else
            {
                AppointmentID = iApptID;
                LocationID = (int)iLocationID;
                VehicleID = iVehicleID;
                ServiceID = iServiceID;
                ClientID = iClientID;
                InvoiceDate = DateTime.Now;
                PrevBal = DataMgr().getClientCurrentBalance(iClientID);
                PopulateDetail(DataMgr().GetInvoiceDefaults(iApptID, iVehicleID, iServiceID, GetJurisdictionID(), iClientID));
            }
            UpdateTotalsInt();
        }

        /// <summary>Adds the lines (with their quantities set) of all services but those to ignore.</summary>
        public virtual void PopulateDetail(List<cInvoiceDetailDR> oDetailColl, List<ServiceID> colServicesToIgnore = null)
        {
            foreach (cInvoiceDetailDR oRow in oDetailColl)
            {
                if (colServicesToIgnore != null && colServicesToIgnore.Contains((ServiceID)oRow.FeeServiceID))
                    continue;
                short iQty = oRow.Qty;
                PopulateDetailQty((ServiceID)oRow.ServiceID, GetJurisdictionID(), ref iQty, (ServiceID)oRow.FeeServiceID);
                oRow.Qty = iQty;
                DetailItems.Add(new cInvoiceDetail(oRow));
            }
        }

        /// <summary>The quantity a service line is billed for: one where none is given.</summary>
        public virtual void PopulateDetailQty(ServiceID iServiceID, JurisdictionID iJurisdictionID, ref short iQty, ServiceID iFeeServiceID)
        {
            if (iQty < 1)
                iQty = 1;
        }

        /// <summary>Starts the invoice from the vehicle's offline snapshot.</summary>
        public virtual void SetupInvoiceViaApp(cOfflineSnapshotDR oSnapshotVehicle)
        {
            CopyFields(oSnapshotVehicle, this);
            BeginPaidToDT = PaidToDT;
            InvoiceDate = DateTime.Now;
            UpdateTotals();
        }

        public virtual void UpdateTotals()
        {
            UpdateTotalsInt();
            UpdateTotalsEvent();
        }

        /// <summary>
        /// Lines split into taxed and untaxed amounts, each tax rate (percent) applied to the taxed
        /// amount and rounded to the cent; payments and adjustments (sign by their factor) summed.
        /// </summary>
        protected void UpdateTotalsInt()
        {
            NonTaxAmt = 0;
            TaxableAmt = 0;
            foreach (cInvoiceDetail oItem in DetailItems)
            {
                if (cNull.ToSysBoolean(oItem.Taxed))
                    TaxableAmt += cNull.ToSysDecimal(oItem.LineTotal);
                else
                    NonTaxAmt += cNull.ToSysDecimal(oItem.LineTotal);
            }
            TotalTax = 0;
            foreach (cInvoiceTaxDR oTax in TaxRates)
            {
                oTax.Amt = Math.Round(TaxableAmt * oTax.Rate / 100, 2, MidpointRounding.AwayFromZero);
                TotalTax += oTax.Amt;
            }
            InvoiceAmt = NonTaxAmt + TaxableAmt + TotalTax + SecTax;
            TotalPayment = Payments.Sum(x => cNull.ToSysDecimal(x.Amt));
            TotalAdjustment = Adjustments.Sum(x => cNull.ToSysDecimal(x.Amt) * cNull.ToSysInt32(x.Factor, 1));
        }

        protected void UpdateTotalsEvent()
        {
            if (TotalsUpdated != null)
                TotalsUpdated(this, EventArgs.Empty);
        }

        /// <summary>The checks before saving: an invoice is for a client and a vehicle on a date.</summary>
        public virtual List<cValidationError> ValidateInvoice()
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            SetRequiredField("ClientID", true);
            SetRequiredField("InvoiceDate", true);
            ValidateInteger(ClientID, "ClientID", oValErrCol);
            ValidateDate(InvoiceDate, "InvoiceDate", oValErrCol);
            return oValErrCol;
        }

        /// <summary>
        /// Saves the invoice with its lines, payments, adjustments and taxes in one transaction;
        /// dtVehiclePTD, when given, becomes the vehicle's paid-to date.
        /// </summary>
        public virtual List<cValidationErrorMulti> SaveInvoice(WebUserID AuditID, bool bAutoCreateAppointment, DateTime? dtVehiclePTD = null)
        {
            List<cValidationErrorMulti> oErrList = ValidateInvoice().Select(x => new cValidationErrorMulti(x.FieldName, x.ErrorMessage, 0, "")).ToList();
            if (oErrList.Count > 0)
                return oErrList;
            UpdateTotalsInt();
            try
            {
                cInvoiceDR oInvoiceDR = new cInvoiceDR();
                CopyFields(this, oInvoiceDR);
                InvoiceID = DataMgr().SaveInvoice(oInvoiceDR, TaxRates, DetailItems, Payments, Adjustments, AuditID, bAutoCreateAppointment);
                if (dtVehiclePTD != null)
                {
                    long iVehicleID = cNull.ToSysInt64(VehicleID);
                    Vehicle oVehicle = RepoJur().Vehicles.FirstOrDefault(x => x.VehicleID == iVehicleID);
                    if (oVehicle != null)
                    {
                        oVehicle.PaidToDt = dtVehiclePTD;
                        RepoJur().SaveChanges();
                    }
                }
            }
            catch (Exception ex)
            {
                oErrList.Add(new cValidationErrorMulti("InvoiceID", ex.Message, 0, ""));
            }
            return oErrList;
        }
    }
}
