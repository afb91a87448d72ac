using Microsoft.EntityFrameworkCore;

namespace PlusDomain
{
    /// <summary>
    /// A jurisdiction database's sets the callers read and write. The base sets come along, since base and
    /// jurisdiction data live in one database and callers use a jurisdiction repository as a base one.
    /// </summary>
    public interface IRepositoryJur : IRepositoryBase
    {
        DbSet<Client> Clients { get; }
        DbSet<Vehicle> Vehicles { get; }
        DbSet<Install> Installs { get; }
        DbSet<Appointment> Appointments { get; }
        DbSet<EventLog> EventLogs { get; }
        DbSet<SCReport> SCReports { get; }
        DbSet<SCException> SCExceptions { get; }
        DbSet<AZReport> AZReports { get; }
        DbSet<AZToReport> AZToReports { get; }
        DbSet<AZReportType> AZReportTypes { get; }
        DbSet<AKReport> AKReports { get; }
        DbSet<WIReport> WIReports { get; }
        DbSet<WIError> WIErrors { get; }
        DbSet<DHSMVReport> DHSMVReports { get; }
        DbSet<MNClientGrantEnroll> MNClientGrantEnrolls { get; }
        DbSet<MNHennepinCountyGrant> MNHennepinCountyGrants { get; }
        DbSet<CAInterlockCup> CAInterlockCups { get; }
        DbSet<ArisRequest> ArisRequests { get; }
        DbSet<ArisResponse> ArisResponses { get; }
        DbSet<OntarioClient> OntarioClients { get; }
        DbSet<MDClient> MDClients { get; }
        DbSet<MDEvent> MDEvents { get; }
        DbSet<Unit> Units { get; }
        DbSet<SCUnitType> SCUnitTypes { get; }
    }
}
