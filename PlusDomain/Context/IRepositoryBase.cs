using Microsoft.EntityFrameworkCore;

namespace PlusDomain
{
    /// <summary>
    /// The base database's sets the callers read and write (users, their locations and functions, services).
    /// </summary>
    public interface IRepositoryBase : IRepoPlusStandard
    {
        DbSet<WebUser> WebUsers { get; }
        DbSet<WebUserLocationXREF> WebUserLocationXREFs { get; }
        DbSet<vw_UserFunctionList> vw_UserFunctionList { get; }
        DbSet<Service> Services { get; }
    }
}
