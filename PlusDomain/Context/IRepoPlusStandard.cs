using Microsoft.EntityFrameworkCore;
using Microsoft.EntityFrameworkCore.Infrastructure;

namespace PlusDomain
{
    /// <summary>
    /// What every repository offers its callers: saving the tracked changes, the database behind it and the
    /// sets read through the plain interface. Implemented by the EF Core contexts BaseContext and JurContext.
    /// </summary>
    public interface IRepoPlusStandard
    {
        DbSet<NMClient> NMClients { get; }

        int SaveChanges();

        /// <summary>The database the repository works on; null when it has none.</summary>
        DatabaseFacade GetDatabase();
    }
}
