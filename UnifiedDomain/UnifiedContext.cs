/*
 * Resolves the connection string once when the context is built, then supplies it to the
 * PostgreSQL provider each time EF Core configures the context. The model setup puts all tables in
 * the unified schema, declares the keys and one-to-one links that the entity classes cannot state
 * by convention, and finally passes the builder to the shared naming helper.
 */
using System.Configuration;
using Microsoft.EntityFrameworkCore;

namespace UnifiedDomain
{
    /// <summary>
    /// The unified option and firmware repository (schema unified) as an EF Core context on PostgreSQL, built
    /// from a connection string or the name of one in the program's config. Navigations load when first read.
    /// </summary>
    public class UnifiedContext : DbContext
    {
        /// <summary>
        /// Fixed at construction, so every configuration of this instance uses the same database.
        /// </summary>
        private readonly string m_sConnectionString;

        public UnifiedContext(string sNameOrConnectionString)
        {
            // The indexer returns null for a name not in the config, so a string that is not a
            // configured name falls through to be used as the connection string itself.
            ConnectionStringSettings oNamed = ConfigurationManager.ConnectionStrings[sNameOrConnectionString];
            m_sConnectionString = oNamed != null ? oNamed.ConnectionString : sNameOrConnectionString;
        }

        public DbSet<UnitOptionSetting> UnitOptionSettings { get; set; }
        public DbSet<UnitOption> UnitOptions { get; set; }
        public DbSet<UnitOptionSetting_UnitOption> UnitOptionSetting_UnitOption { get; set; }
        public DbSet<UnitOptionGroup> UnitOptionGroups { get; set; }
        public DbSet<UnitOptionGroup_UnitOption> UnitOptionGroup_UnitOption { get; set; }
        public DbSet<FirmwareRevision_UnitOption> FirmwareRevision_UnitOption { get; set; }
        public DbSet<Client_UnitOption> Client_UnitOption { get; set; }
        public DbSet<Location> Locations { get; set; }
        public DbSet<LocationExtended> LocationExtendeds { get; set; }
        public DbSet<Jurisdiction> Jurisdictions { get; set; }
        public DbSet<JurisdictionExtended> JurisdictionExtendeds { get; set; }
        public DbSet<WebUser> WebUsers { get; set; }
        public DbSet<WebUserExtended> WebUserExtendeds { get; set; }
        public DbSet<EventLogCodeType> EventLogCodeTypes { get; set; }

        protected override void OnConfiguring(DbContextOptionsBuilder oOptions)
        {
            // Plain Npgsql with no proxies, because lazy loading comes from the ILazyLoader
            // constructor of each entity.
            oOptions.UseNpgsql(m_sConnectionString);
        }

        protected override void OnModelCreating(ModelBuilder oModelBuilder)
        {
            // Applies to every table below that does not set its own schema.
            oModelBuilder.HasDefaultSchema("unified");
            // Join tables get composite keys because neither id alone is unique.
            oModelBuilder.Entity<UnitOption_UnitOptionType>().HasKey(x => new { x.UnitOptionId, x.UnitOptionTypeId });
            oModelBuilder.Entity<UnitOptionSetting_UnitOption>().HasKey(x => new { x.UnitOptionSettingId, x.UnitOptionId });
            oModelBuilder.Entity<UnitOptionGroup_UnitOption>().HasKey(x => new { x.UnitOptionGroupId, x.UnitOptionId });
            oModelBuilder.Entity<FirmwareRevision_UnitOption>().HasKey(x => new { x.FirmwareRevisionId, x.UnitOptionId });
            oModelBuilder.Entity<Client_UnitOption>().HasKey(x => new { x.ClientId, x.UnitOptionId });
            // Each extended table shares the key of the entity it extends, so there is at most one
            // row per unified id.
            oModelBuilder.Entity<LocationExtended>().HasKey(x => x.LocationId);
            oModelBuilder.Entity<JurisdictionExtended>().HasKey(x => x.JurisdictionId);
            oModelBuilder.Entity<WebUserExtended>().HasKey(x => x.WebUserId);
            // WithMany() with no argument, because WebUser has no collection of settings; AddBy is
            // used in place of a conventional foreign key name.
            oModelBuilder.Entity<UnitOptionSetting>().HasOne(x => x.WebUser).WithMany().HasForeignKey(x => x.AddBy);
            // HasForeignKey names LocationExtended as the dependent side, so a LocationExtended
            // row needs an existing Location.
            oModelBuilder.Entity<Location>().HasOne(x => x.LocationExtended).WithOne().HasForeignKey<LocationExtended>(x => x.LocationId);
            oModelBuilder.Entity<Jurisdiction>().HasOne(x => x.JurisdictionExtended).WithOne().HasForeignKey<JurisdictionExtended>(x => x.JurisdictionId);
            // Called last, so the model it receives already holds every entity, key and
            // relationship configured above.
            PlusDomain.cContextNaming.LowerCaseNames(oModelBuilder);
        }
    }
}
