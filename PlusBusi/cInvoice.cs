using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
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

        public cInvoice() { InitLists(); }

        public cInvoice(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { InitLists(); }

        /// <summary>Raised when UpdateTotals has worked the totals out anew.</summary>
        [field: NonSerialized]
        public event EventHandler TotalsUpdated;
        /// <summary>Raised when a payment row is added or removed (TotalPayment is summed anew first).</summary>
        [field: NonSerialized]
        public event EventHandler PaymentUpdated;
        /// <summary>Raised when an adjustment row is added or removed (TotalAdjustment is summed anew first).</summary>
        [field: NonSerialized]
        public event EventHandler AdjustmentUpdated;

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
        public DateTime NextServiceDate { get; set; }
        public object NextMonitorDate { get; set; }
        public DateTime NextAppointmentDT { get; set; }
        public object ProgramTypeID { get; set; }
        public object Indigent { get; set; }
        public object MonitorDiscount { get; set; }
        public object ProtPlan { get; set; }
        /// <summary>The vehicle's yearly anniversary (NM's batch fee).</summary>
        public object Anniversary { get; set; }
        /// <summary>The invoice's PDF once one is made (null before).</summary>
        public string PDFFileName { get; set; }

        public decimal NonTaxAmt { get; set; }
        public decimal TaxableAmt { get; set; }
        public decimal TotalTax { get; set; }
        public decimal SecTax { get; set; }
        public decimal InvoiceAmt { get; set; }
        public decimal PrevBal { get; set; }
        public decimal TotalPayment { get; set; }
        public decimal TotalAdjustment { get; set; }

        /// <summary>Days of monitoring this invoice pays for (the daily-monitoring lines' quantity).</summary>
        public int DaysPaid { get; set; }
        /// <summary>The paid-to date an MMU invoice works out (BeginPaidToDT plus DaysPaid).</summary>
        public DateTime MMUPaidToDT { get; set; }
        public bool ChargeBackDays { get; set; }
        public bool MissedAppointment { get; set; }
        public bool Indian { get; set; }
        /// <summary>The client's card is billed for monitoring (recurring payments).</summary>
        public bool bActiveCard { get; set; }
        /// <summary>The next service date was set by hand: the date rules leave it alone.</summary>
        public bool ManualServiceDate { get; set; }
        /// <summary>The location's least number of days from the invoice to the next service.</summary>
        public int MinServiceDays { get; set; }
        /// <summary>The event-log service (PlusDomain.EventLogServiceID) the invoice's service falls under.</summary>
        public int EventLogServiceID { get; set; }
        public object SwapToOdometer { get; set; }
        public object ProgEOPEligibleDate { get; set; }
        /// <summary>Days of daily monitoring among the client's past-due charges on this invoice.</summary>
        public int UnInvoicedMonitoringDays { get; set; }
        /// <summary>The service run the invoice belongs to is finished.</summary>
        public bool Completed { get; set; }
        /// <summary>The location's fees for the client's fee group (where the daily-monitoring fee is found offline).</summary>
        public List<cFeeListLocClientDR> OfflineFeeList { get; set; }

        public cInvoiceDetailCollection DetailItems { get; set; } = new cInvoiceDetailCollection();

        private cPaymentCollection m_colPayments;
        private cAdjustmentCollection m_colAdjustments;

        public cPaymentCollection Payments
        {
            get { return m_colPayments; }
            set
            {
                m_colPayments = value;
                if (value != null)
                    value.ListChanged += (s, e) => { TotalPayment = PaymentTotal(); PaymentUpdated?.Invoke(this, EventArgs.Empty); };
            }
        }

        public cAdjustmentCollection Adjustments
        {
            get { return m_colAdjustments; }
            set
            {
                m_colAdjustments = value;
                if (value != null)
                    value.ListChanged += (s, e) => { TotalAdjustment = AdjustmentTotal(); AdjustmentUpdated?.Invoke(this, EventArgs.Empty); };
            }
        }
        /// <summary>The location's tax rates (percent); each keeps the tax it gives on this invoice.</summary>
        public List<cInvoiceTaxDR> TaxRates { get; set; } = new List<cInvoiceTaxDR>();
        /// <summary>The jurisdiction's report record to save with the invoice, if any.</summary>
        public cInvoiceReportRecordGeneric JurReportGeneric { get; set; }

        private void InitLists()
        {
            Payments = new cPaymentCollection();
            Adjustments = new cAdjustmentCollection();
        }

        private decimal PaymentTotal()
        {
            return Payments.Sum(x => cNull.ToSysDecimal(x.Amt));
        }

        private decimal AdjustmentTotal()
        {
            return Adjustments.Sum(x => cNull.ToSysDecimal(x.Amt) * cNull.ToSysInt32(x.Factor, 1));
        }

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
            decimal nSavedAmt = InvoiceAmt;
            UpdateTotalsInt();
            // A saved invoice keeps the amount it was saved with; its tax is what that amount holds beyond its lines (no rates are stored with it).
            if (iInvoiceID > 0)
            {
                TotalTax = nSavedAmt - InvoiceAmt;
                InvoiceAmt = nSavedAmt;
            }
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
            TotalPayment = PaymentTotal();
            TotalAdjustment = AdjustmentTotal();
        }

        protected void UpdateTotalsEvent()
        {
            if (TotalsUpdated != null)
                TotalsUpdated(this, EventArgs.Empty);
        }

        #region Monitoring days and service dates

        private static readonly ServiceID[] sm_aMonitorServices = { ServiceID.monitor, ServiceID.Monitoring, ServiceID.MonitorInvoice,
            ServiceID.MonitorLP, ServiceID.MonitorNoActivationFee, ServiceID.MonitorWaterfallSwap, ServiceID.DeviceServiceFEP_NC1_Monitor,
            ServiceID.PAM_DailyMonitor, ServiceID.PAM_MonthlyMonitor };
        private static readonly ServiceID[] sm_aMonitorDailyServices = { ServiceID.Monitoring, ServiceID.MonitorLP, ServiceID.PAM_DailyMonitor };

        /// <summary>A monitoring visit (monthly or daily monitoring, monitor invoice, swap for monitoring).</summary>
        public static bool IsMonitorService(ServiceID iServiceID)
        {
            return sm_aMonitorServices.Contains(iServiceID);
        }

        /// <summary>A fee billed per day of monitoring (its quantity is a number of days).</summary>
        public static bool IsMonitorDailyService(ServiceID iServiceID)
        {
            return sm_aMonitorDailyServices.Contains(iServiceID);
        }

        private DateTime InvoiceDay()
        {
            return (cNull.ToNDateTime(InvoiceDate) ?? DateTime.Now).Date;
        }

        /// <summary>The paid-to date before this invoice; the invoice day where there is none.</summary>
        private DateTime BeginPaidToDay()
        {
            return (cNull.ToNDateTime(BeginPaidToDT) ?? InvoiceDay()).Date;
        }

        private static bool IsDailyMonitorLine(cInvoiceDetail oItem)
        {
            return oItem.UnInvoicedDate == null && IsMonitorDailyService((ServiceID)oItem.ServiceID.GetValueOrDefault());
        }

        private static cInvoiceDetail NewLine(cFeeListLocClientDR oFee, short iQty)
        {
            return new cInvoiceDetail(new cInvoiceDetailDR { InvoiceDetailID = -1, InvoiceID = -1, FeeID = oFee.FeeID, ServiceID = oFee.ServiceID,
                FeeServiceID = oFee.ServiceID, Description = oFee.Description, Qty = iQty, UnitPrice = oFee.Price, BasePrice = oFee.Price,
                Taxed = oFee.Taxable, Cost = oFee.Cost, AutoPopulated = true });
        }

        /// <summary>The daily-monitoring line (not a past-due one); made from the offline fee list when the invoice has none.</summary>
        private cInvoiceDetail GetDailyMonitorLine()
        {
            cInvoiceDetail oLine = DetailItems.FirstOrDefault(IsDailyMonitorLine);
            cFeeListLocClientDR oFee = OfflineFeeList == null ? null : OfflineFeeList.FirstOrDefault(x => IsMonitorDailyService((ServiceID)x.ServiceID));
            if (oLine == null && oFee != null)
            {
                oLine = NewLine(oFee, 0);
                DetailItems.Add(oLine);
            }
            return oLine;
        }

        private void SetDaysPaid(int iDays)
        {
            cInvoiceDetail oLine = GetDailyMonitorLine();
            if (oLine == null)
                return;
            DaysPaid = Math.Max(0, Math.Min(iDays, short.MaxValue));
            oLine.Qty = (short)DaysPaid;
            UpdateTotals();
        }

        /// <summary>
        /// The days of monitoring the cash buys at the daily fee (with its taxes where it is taxed),
        /// whole days only: 50.00 at 3.00 a day buys 16 days.
        /// </summary>
        public virtual void UpdateMonitorDaysByCash(decimal nCash)
        {
            cInvoiceDetail oLine = GetDailyMonitorLine();
            decimal nDayPrice = oLine == null ? 0 : oLine.UnitPrice.GetValueOrDefault() * (oLine.Taxed ? 1 + TaxRates.Sum(x => x.Rate) / 100 : 1);
            if (nDayPrice > 0)
                SetDaysPaid((int)Math.Floor(nCash / nDayPrice));
        }

        /// <summary>The days of monitoring from the paid-to date to the date chosen (none for a date before it).</summary>
        public virtual void UpdateMonitorDaysByDate(DateTime dtPaidTo)
        {
            SetDaysPaid((dtPaidTo.Date - BeginPaidToDay()).Days);
        }

        /// <summary>
        /// Works the dates out from the lines: DaysPaid (the daily-monitoring lines' quantity, past-due
        /// lines aside), PaidToDT (the paid-to date before the invoice plus DaysPaid) and, unless it was
        /// set by hand, the next service date: the end of the monitoring interval, or the new paid-to
        /// date where that comes first (a client whose card pays the monitoring gets the interval's
        /// end); where the date may not change, the one the client has. Returns the paid-through text.
        /// </summary>
        protected string UpdateServiceDates(DateTime dtIntervalEnd, DateTime dtClientNext, bool bActiveCard, bool bAllowNSDChange, string sDateFormat)
        {
            DaysPaid = DetailItems.Where(IsDailyMonitorLine).Sum(x => (int)x.Qty.GetValueOrDefault());
            DateTime dtPaidTo = BeginPaidToDay().AddDays(DaysPaid);
            PaidToDT = dtPaidTo;
            if (!bAllowNSDChange)
                NextServiceDate = dtClientNext;
            else if (!ManualServiceDate)
                NextServiceDate = bActiveCard || dtPaidTo <= InvoiceDay() || dtPaidTo > dtIntervalEnd ? dtIntervalEnd : dtPaidTo;
            return string.Format("Client is currently paid until {0}. Client will now be paid through {1}", BeginPaidToDay().ToString(sDateFormat), dtPaidTo.ToString(sDateFormat))
                + Environment.NewLine + " This invoice will extend service until " + NextServiceDate.ToString(sDateFormat);
        }

        /// <summary>
        /// UpdateServiceDates with the vehicle's monitoring interval (MonIntvl in MonIntvlUnit: d, ww, m
        /// or yyyy) from the invoice date. bIsOnline: the base rule is the same on- and offline.
        /// </summary>
        public virtual string UpdateNextServiceDate(cOfflineSnapshotDR oSnapshot, bool bClientHasActiveCard, bool bAllowNSDChange, bool bIsOnline, string sDateFormat)
        {
            DateTime dtStart = InvoiceDay();
            int iIntvl = oSnapshot.MonIntvl;
            DateTime dtEnd;
            switch ((oSnapshot.MonIntvlUnit ?? "").Trim().ToLowerInvariant())
            {
                case "ww": dtEnd = dtStart.AddDays(7 * iIntvl); break;
                case "m": dtEnd = dtStart.AddMonths(iIntvl); break;
                case "yyyy": dtEnd = dtStart.AddYears(iIntvl); break;
                default: dtEnd = dtStart.AddDays(iIntvl); break;
            }
            return UpdateServiceDates(dtEnd, oSnapshot.NextServiceDate, bClientHasActiveCard, bAllowNSDChange, sDateFormat);
        }

        /// <summary>UpdateServiceDates for Quick Service: the interval is MonIntvl days, the format the items'.</summary>
        public virtual string QSUpdateNextServiceDate(cQuickService.QSInvoiceItems oItems)
        {
            return UpdateServiceDates(InvoiceDay().AddDays(oItems.MonIntvl), oItems.NextServiceDate, oItems.ClientHasActiveCard, true, oItems.DateFormat);
        }

        /// <summary>Adds the client's unpaid, uninvoiced charges; their daily-monitoring days give UnInvoicedMonitoringDays.</summary>
        public virtual cInvoiceDetailCollection UpdateDetailsWithUnpaidUnInvoicedItems(List<cInvoiceDetail> colItems)
        {
            foreach (cInvoiceDetail oItem in colItems)
            {
                DetailItems.Add(oItem);
                if (IsMonitorDailyService((ServiceID)oItem.ServiceID.GetValueOrDefault()))
                    UnInvoicedMonitoringDays += oItem.Qty.GetValueOrDefault();
            }
            return DetailItems;
        }

        private void RemoveDailyMonitorLines()
        {
            DetailItems.RemoveAll(IsDailyMonitorLine);
        }

        /// <summary>
        /// Online: a client whose card is billed (bActiveCard) pays the daily monitoring on the card,
        /// so its lines leave the invoice; a reset whose return fee the card was not charged in the
        /// last two hours (bIsUnInvoiced) gets the location's Reset Return Fee line. The location's
        /// no-service-payments rule (bDisallowServicePayments) changes no line.
        /// </summary>
        public virtual cInvoiceDetailCollection UpdateDetailsForRecurringPaymentsOnline(bool bActiveCard, bool bIsUnInvoiced, List<cFeeListLocClientDR> colFeeList, bool bDisallowServicePayments)
        {
            if (!bActiveCard)
                return DetailItems;
            RemoveDailyMonitorLines();
            cFeeListLocClientDR oFee = colFeeList == null ? null : colFeeList.FirstOrDefault(x => (x.Description ?? "").StartsWith("Reset Return", StringComparison.OrdinalIgnoreCase));
            if (bIsUnInvoiced && oFee != null && !DetailItems.Any(x => x.FeeID == oFee.FeeID))
                DetailItems.Add(NewLine(oFee, 1));
            return DetailItems;
        }

        /// <summary>
        /// Offline: the daily monitoring of a client whose card is billed leaves the invoice while the
        /// card's billing is current (paid to no more than iRecurringBillingDays before the invoice
        /// day); behind that, it is paid here.
        /// </summary>
        public virtual cInvoiceDetailCollection UpdateDetailsForRecurringPayments(bool bClientHasActiveCard, DateTime dtPaidToDT, int iRecurringBillingDays, bool bDisallowServicePayments)
        {
            if (bClientHasActiveCard && dtPaidToDT.Date.AddDays(iRecurringBillingDays) >= InvoiceDay())
                RemoveDailyMonitorLines();
            return DetailItems;
        }

        /// <summary>The invoice's dates, one a line (those that are set), for the invoice's tooltip.</summary>
        public virtual string GetInvoiceDatesTooltip()
        {
            StringBuilder sb = new StringBuilder();
            foreach (Tuple<string, object> oDate in new[] { Tuple.Create("Paid to before this invoice", BeginPaidToDT), Tuple.Create("Paid to after this invoice", PaidToDT),
                Tuple.Create("Next service", (object)NextServiceDate), Tuple.Create("Next monitor", NextMonitorDate), Tuple.Create("Next appointment", (object)NextAppointmentDT),
                Tuple.Create("End of program eligible", ProgEOPEligibleDate) })
                if (cNull.ToNDateTime(oDate.Item2) != null)
                    sb.AppendLine(oDate.Item1 + ": " + cNull.ToSysDateTime(oDate.Item2).ToShortDateString());
            if (UnInvoicedMonitoringDays > 0)
                sb.AppendLine("Uninvoiced monitoring days: " + UnInvoicedMonitoringDays);
            return sb.ToString().TrimEnd();
        }

        #endregion

        /// <summary>
        /// The checks before saving: an invoice is for a client on a date; odometer readings are
        /// whole numbers; the next service lies at least the location's MinServiceDays after the
        /// invoice date (not for error-log services, which set no next service).
        /// </summary>
        public virtual List<cValidationErrorMulti> ValidateInvoice()
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            SetRequiredField("ClientID", true);
            SetRequiredField("InvoiceDate", true);
            ValidateInteger(ClientID, "ClientID", oValErrCol);
            ValidateDate(InvoiceDate, "InvoiceDate", oValErrCol);
            ValidateInteger(Odometer, "Odometer", oValErrCol, 0, int.MaxValue);
            ValidateInteger(SwapToOdometer, "SwapToOdometer", oValErrCol, 0, int.MaxValue);
            DateTime? dtNext = cNull.ToNDateTime(NextServiceDate);
            if (MinServiceDays > 0 && EventLogServiceID != (int)PlusDomain.EventLogServiceID.ErrorLog && dtNext != null
                && dtNext.Value.Date < InvoiceDay().AddDays(MinServiceDays))
                ValidateFail(oValErrCol, "NextServiceDate", string.Format("The next service date must be at least {0} days after the invoice date", MinServiceDays));
            return oValErrCol.Select(x => new cValidationErrorMulti(x.FieldName, x.ErrorMessage, 0, "")).ToList();
        }

        /// <summary>"" when a first odometer reading can be taken, else why not (iOdometer -1: the text was no whole number).</summary>
        public virtual string ValidateStartingOdometer(int iOdometer)
        {
            return iOdometer < 0 ? string.Format("The odometer reading must be a whole number from 0 to {0}", int.MaxValue) : "";
        }

        /// <summary>"" when the new reading is above the previous one, else the question whether to keep it.</summary>
        public virtual string ValidateOdometer(int iPreviousOdometer, int iNewOdometer)
        {
            return iNewOdometer > iPreviousOdometer ? ""
                : string.Format("The odometer reading {0} is not above the previous reading {1}. Keep it?", iNewOdometer, iPreviousOdometer);
        }

        /// <summary>The balance on the client's newest invoice snapshot (0 without one).</summary>
        public decimal GetClientBalanceFromInvoiceSnapshot(long lClientID)
        {
            return DataMgr().GetClientBalanceFromInvoiceSnapshot(lClientID);
        }

        /// <summary>
        /// Saves the invoice with its lines, payments, adjustments and taxes in one transaction;
        /// dtVehiclePTD, when given, becomes the vehicle's paid-to date.
        /// </summary>
        public virtual List<cValidationErrorMulti> SaveInvoice(WebUserID AuditID, bool bAutoCreateAppointment, DateTime? dtVehiclePTD = null)
        {
            List<cValidationErrorMulti> oErrList = ValidateInvoice();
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
