/*
 * Extends the flat client record in ClientDO with object references to related records: many
 * collection properties plus single references to lookup and per-client objects. The constructor
 * gives most collection properties an empty List so callers can add to them at once. The single
 * references and the two uvw_ collections start null until something assigns them. No other logic
 * runs here, and the ID properties inherited from ClientDO and the objects declared here are
 * separate auto-properties that nothing in these classes keeps in step.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    /// <summary>
    /// Inherits every scalar field, the client ID constants, the validation hook and the display
    /// metadata from ClientDO, and adds only reference properties and a constructor.
    /// </summary>
    public class Client : ClientDO
    {
        /// <summary>
        /// Assigns a fresh, empty List to each collection property below except
        /// uvw_ClientVehicleSearchs and uvw_VehicleClients. On a new Client, a call such as
        /// Appointments.Add(x) therefore works without a null check, and each instance gets its own
        /// lists rather than sharing one.
        /// </summary>
        public Client()
        {
            this.Appointments = new List<Appointment>();
            this.AppointmentAudits = new List<AppointmentAudit>();
            this.AZReports = new List<AZReport>();
            this.CAInterlockCups = new List<CAInterlockCup>();
            this.MNClientGrantEnrolls = new List<MNClientGrantEnroll>();
            this.ClientAudits = new List<ClientAudit>();
            this.ClientComments = new List<ClientComment>();
            this.ClientFiles = new List<ClientFile>();
            this.ClientOptionAudits = new List<ClientOptionAudit>();
            this.Contacts = new List<Contact>();
            this.ContractorInvoices = new List<ContractorInvoice>();
            this.COReports = new List<COReport>();
            this.CTReports = new List<CTReport>();
            this.DHSMVReports = new List<DHSMVReport>();
            this.EventLogRealTimeHeaders = new List<EventLogRealTimeHeader>();
            this.FLNotifies = new List<FLNotify>();
            this.Invoices = new List<Invoice>();
            this.MDClients = new List<MDClient>();
            this.MIReports = new List<MIReport>();
            this.MIVehicleDates = new List<MIVehicleDate>();
            this.MMUTestTimes = new List<MMUTestTime>();
            this.MN30DayAnniversary = new List<MN30DayAnniversary>();
            this.MNReports = new List<MNReport>();
            this.MNToReports = new List<MNToReport>();
            this.MOClientCases = new List<MOClientCase>();
            this.MOReports = new List<MOReport>();
            this.NEReports = new List<NEReport>();
            this.NMClients = new List<NMClient>();
            this.NMServices = new List<NMService>();
            this.OntarioReports = new List<OntarioReport>();
            this.PhotoTamperLogs = new List<PhotoTamperLog>();
            this.RandomTestTimes = new List<RandomTestTime>();
            this.SCReports = new List<SCReport>();
            this.TennesseeReports = new List<TennesseeReport>();
            this.Vehicles = new List<Vehicle>();
            this.WAReports = new List<WAReport>();
        }
    
        /// <summary>
        /// Every property is virtual, so a derived type can override the getter and setter. Because
        /// the setters are public, a caller can replace a list set in the constructor with another
        /// collection or with null.
        /// </summary>
        public virtual ICollection<Appointment> Appointments { get; set; }
        public virtual ICollection<AppointmentAudit> AppointmentAudits { get; set; }
        public virtual ICollection<AZReport> AZReports { get; set; }
        public virtual ICollection<CAInterlockCup> CAInterlockCups { get; set; }
        public virtual ICollection<MNClientGrantEnroll> MNClientGrantEnrolls { get; set; }
        public virtual ICollection<ClientAudit> ClientAudits { get; set; }
        public virtual ICollection<ClientComment> ClientComments { get; set; }
        public virtual ICollection<ClientFile> ClientFiles { get; set; }
        /// <summary>
        /// ClientOption is a single object rather than a collection and is not set in the
        /// constructor, so it reads null on a new Client. The same holds for MIAnnualReportRequest,
        /// MIClient, OntarioClient, RestrictedDriveTime and WarmupTime below.
        /// </summary>
        public virtual ClientOption ClientOption { get; set; }
        public virtual ICollection<ClientOptionAudit> ClientOptionAudits { get; set; }
        public virtual ICollection<Contact> Contacts { get; set; }
        public virtual ICollection<ContractorInvoice> ContractorInvoices { get; set; }
        public virtual ICollection<COReport> COReports { get; set; }
        public virtual ICollection<CTReport> CTReports { get; set; }
        public virtual ICollection<DHSMVReport> DHSMVReports { get; set; }
        public virtual ICollection<EventLogRealTimeHeader> EventLogRealTimeHeaders { get; set; }
        public virtual ICollection<FLNotify> FLNotifies { get; set; }
        public virtual ICollection<Invoice> Invoices { get; set; }
        public virtual ICollection<MDClient> MDClients { get; set; }
        public virtual MIAnnualReportRequest MIAnnualReportRequest { get; set; }
        public virtual MIClient MIClient { get; set; }
        public virtual ICollection<MIReport> MIReports { get; set; }
        public virtual ICollection<MIVehicleDate> MIVehicleDates { get; set; }
        public virtual ICollection<MMUTestTime> MMUTestTimes { get; set; }
        public virtual ICollection<MN30DayAnniversary> MN30DayAnniversary { get; set; }
        public virtual ICollection<MNReport> MNReports { get; set; }
        public virtual ICollection<MNToReport> MNToReports { get; set; }
        public virtual ICollection<MOClientCase> MOClientCases { get; set; }
        public virtual ICollection<MOReport> MOReports { get; set; }
        public virtual ICollection<NEReport> NEReports { get; set; }
        public virtual ICollection<NMClient> NMClients { get; set; }
        public virtual ICollection<NMService> NMServices { get; set; }
        public virtual OntarioClient OntarioClient { get; set; }
        public virtual ICollection<OntarioReport> OntarioReports { get; set; }
        public virtual ICollection<PhotoTamperLog> PhotoTamperLogs { get; set; }
        public virtual ICollection<RandomTestTime> RandomTestTimes { get; set; }
        public virtual RestrictedDriveTime RestrictedDriveTime { get; set; }
        public virtual ICollection<SCReport> SCReports { get; set; }
        public virtual ICollection<TennesseeReport> TennesseeReports { get; set; }
        public virtual ICollection<Vehicle> Vehicles { get; set; }
        public virtual ICollection<WAReport> WAReports { get; set; }
        public virtual WarmupTime WarmupTime { get; set; }
        /// <summary>
        /// From here to PreferredContact each reference shares a stem with an ID property in
        /// ClientDO, for example Location beside LocationID and Promo beside PromoID. Being plain
        /// auto-properties, assigning one does not change the other.
        /// </summary>
        public virtual ClientStatu ClientStatus { get; set; }
        public virtual Location Location { get; set; }
        public virtual NameSuffix NameSuffix { get; set; }
        public virtual ProgramType ProgramType { get; set; }
        public virtual FeeGroup FeeGroup { get; set; }
        public virtual ReportingAgency ReportingAgency { get; set; }
        public virtual OptionSetting OptionSetting { get; set; }
        public virtual Language Language { get; set; }
        public virtual MobileCarrier MobileCarrier { get; set; }
        public virtual HearAbout HearAbout { get; set; }
        public virtual Promo Promo { get; set; }
        public virtual ClientType ClientType { get; set; }
        public virtual PreferredContact PreferredContact { get; set; }
        /// <summary>
        /// These two collections are left out of the constructor, so unlike the lists above they
        /// are null on a new Client and must be assigned before items are added.
        /// </summary>
        public virtual ICollection<uvw_ClientVehicleSearch> uvw_ClientVehicleSearchs { get; set; }
        public virtual ICollection<uvw_VehicleClient> uvw_VehicleClients { get; set; }
    }
}
