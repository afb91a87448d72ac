/*
 * Jurisdiction-database context that extends BaseContext. It adds the jurisdiction sets, widens
 * the list of kept navigations and supplies the relationships that conventions miss. The base
 * OnModelCreating drives the build order: KeepNavigations uses this override's list, then the
 * composite key is set, then DefaultKeys, then this Relationships, then LowerCaseNames. Each
 * navigation configured in Relationships also appears in the kept list, so the two must change
 * together.
 */
using System.Collections.Generic;
using Microsoft.EntityFrameworkCore;

namespace PlusDomain
{
    /// <summary>
    /// A jurisdiction database as an EF Core context on PostgreSQL; it holds the base sets as well, since the
    /// base and jurisdiction tables share one database.
    /// </summary>
    public class JurContext : BaseContext, IRepositoryJur
    {
        /// <summary>
        /// Built on top of base.KeptNavigations so the base navigations stay. Each call returns a
        /// new set. A kept entry also brings its target type into the model: "Vehicle.Installs"
        /// adds Install, and "Install.Unit" then adds Unit.
        /// </summary>
        protected override ICollection<string> KeptNavigations => new HashSet<string>(base.KeptNavigations) {
            "SCReport.EventLog", "SCReport.SCExceptions", "SCReport.SCReport1", "SCReport.EventlogService", "SCReport.Client",
            "SCException.SCReport", "EventLog.Vehicle", "Vehicle.Installs", "Vehicle.Client", "Client.SCReports",
            "Install.Unit", "Unit.UnitType", "AZReport.EventLog", "AZToReport.EventLog", "WIReport.EventLog",
            "DHSMVReport.EventLog", "DHSMVReport.DHSMVReturnCode", "WIError.WIErrorCode1",
            "MNClientGrantEnroll.MNHennepinCountyGrant", "ArisRequest.ArisResponses" };

        /// <summary>
        /// The base constructor resolves a config name to its connection string, or uses the text
        /// itself.
        /// </summary>
        public JurContext(string sNameOrConnectionString) : base(sNameOrConnectionString) { }

        /// <summary>
        /// KeepNavigations reads these through GetType(), so the sets declared here are its
        /// starting types even though model building runs in BaseContext.
        /// </summary>
        public DbSet<Client> Clients { get; set; }
        public DbSet<Vehicle> Vehicles { get; set; }
        public DbSet<Install> Installs { get; set; }
        public DbSet<Appointment> Appointments { get; set; }
        public DbSet<EventLog> EventLogs { get; set; }
        public DbSet<SCReport> SCReports { get; set; }
        public DbSet<SCException> SCExceptions { get; set; }
        public DbSet<AZReport> AZReports { get; set; }
        public DbSet<AZToReport> AZToReports { get; set; }
        public DbSet<AZReportType> AZReportTypes { get; set; }
        public DbSet<AKReport> AKReports { get; set; }
        public DbSet<WIReport> WIReports { get; set; }
        public DbSet<WIError> WIErrors { get; set; }
        public DbSet<DHSMVReport> DHSMVReports { get; set; }
        public DbSet<MNClientGrantEnroll> MNClientGrantEnrolls { get; set; }
        public DbSet<MNHennepinCountyGrant> MNHennepinCountyGrants { get; set; }
        public DbSet<CAInterlockCup> CAInterlockCups { get; set; }
        public DbSet<ArisRequest> ArisRequests { get; set; }
        public DbSet<ArisResponse> ArisResponses { get; set; }
        public DbSet<OntarioClient> OntarioClients { get; set; }
        public DbSet<MDClient> MDClients { get; set; }
        public DbSet<MDEvent> MDEvents { get; set; }
        public DbSet<Unit> Units { get; set; }
        public DbSet<SCUnitType> SCUnitTypes { get; set; }

        /// <summary>
        /// Runs after navigations are pruned and keys defaulted, and before LowerCaseNames, so
        /// these foreign-key columns are lower-cased too.
        /// </summary>
        protected override void Relationships(ModelBuilder oModelBuilder)
        {
            // WithMany() has no argument because EventLog keeps no navigation back to AZToReport.
            oModelBuilder.Entity<AZToReport>().HasOne(x => x.EventLog).WithMany().HasForeignKey(x => x.EventlogID);
            // The key column is RequestID, not a name built from ArisRequest.
            oModelBuilder.Entity<ArisRequest>().HasMany(x => x.ArisResponses).WithOne(x => x.ArisRequest).HasForeignKey(x => x.RequestID);
            oModelBuilder.Entity<MNClientGrantEnroll>().HasOne(x => x.MNHennepinCountyGrant).WithMany().HasForeignKey(x => x.HennepinCountyGrantID);
            // WIErrorCode is the foreign-key column, while WIErrorCode1 is its navigation.
            oModelBuilder.Entity<WIError>().HasOne(x => x.WIErrorCode1).WithMany().HasForeignKey(x => x.WIErrorCode);
            // SCReport1: the reports that replace this one (their Replaces holds its id).
            oModelBuilder.Entity<SCReport>().HasMany(x => x.SCReport1).WithOne().HasForeignKey(x => x.Replaces);
        }
    }
}
