using System.Collections.Generic;
using Microsoft.EntityFrameworkCore;
using Microsoft.EntityFrameworkCore.Infrastructure;
using System.Configuration;

namespace PlusDomain
{
    /// <summary>
    /// The base database as an EF Core context on PostgreSQL, built from a connection string or the name of
    /// one in the program's config.
    /// </summary>
    public class BaseContext : DbContext, IRepositoryBase
    {
        private readonly string m_sConnectionString;

        /// <summary>The navigations the callers query ("Type.Navigation"); the others stay out of the model.</summary>
        protected virtual ICollection<string> KeptNavigations => new HashSet<string> {
            "WebUserLocationXREF.Location", "Location.Jurisdiction",
            "vw_UserFunctionList.SecurityFunction", "SecurityFunction.SecurityModule" };

        public BaseContext(string sNameOrConnectionString)
        {
            ConnectionStringSettings oNamed = ConfigurationManager.ConnectionStrings[sNameOrConnectionString];
            m_sConnectionString = oNamed != null ? oNamed.ConnectionString : sNameOrConnectionString;
        }

        public DbSet<NMClient> NMClients { get; set; }
        public DbSet<WebUser> WebUsers { get; set; }
        public DbSet<WebUserLocationXREF> WebUserLocationXREFs { get; set; }
        public DbSet<vw_UserFunctionList> vw_UserFunctionList { get; set; }
        public DbSet<Service> Services { get; set; }
        public DbSet<FirmwareRevision> FirmwareRevisions { get; set; }
        public DbSet<FirmwareRevisionJurisdictionXREF> FirmwareRevisionJurisdictionXREFs { get; set; }

        public DatabaseFacade GetDatabase()
        {
            return Database;
        }

        protected override void OnConfiguring(DbContextOptionsBuilder oOptions)
        {
            oOptions.UseNpgsql(m_sConnectionString);
        }

        protected override void OnModelCreating(ModelBuilder oModelBuilder)
        {
            cContextNaming.KeepNavigations(oModelBuilder, this, KeptNavigations);
            oModelBuilder.Entity<FirmwareRevisionJurisdictionXREF>().HasKey(x => new { x.FirmwareRevisionID, x.JurisdictionID });
            cContextNaming.DefaultKeys(oModelBuilder);
            Relationships(oModelBuilder);
            cContextNaming.LowerCaseNames(oModelBuilder);
        }

        /// <summary>Relationships whose foreign key the conventions do not find by its name.</summary>
        protected virtual void Relationships(ModelBuilder oModelBuilder) { }
    }
}
