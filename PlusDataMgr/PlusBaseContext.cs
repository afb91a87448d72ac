/*
 * Maps the base database's tables to EF Core entities and gives the managers one context over
 * them. PlusBaseDB lists the sets and adds one value conversion; cLinqContext, its base, connects
 * to PostgreSQL with the connection string it is given and applies the shared lower-case naming
 * when the model is built. Rows added with InsertOnSubmit, or changed after being read, are
 * tracked by the context and written only when SubmitChanges is called. Each entity class names
 * its table with [Table] and its primary key with [Key]; its other properties map to columns by
 * name.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Microsoft.EntityFrameworkCore;
using PlusDomain;

namespace PlusDataMgr.PlusBaseContext
{
    /// <summary>The base database's tables the managers read and write through LINQ.</summary>
    public class PlusBaseDB : cLinqContext
    {
        /// <summary>
        /// The string is only stored here and used when EF Core first configures the context, so a
        /// bad string fails at the first query or save, not at construction.
        /// </summary>
        public PlusBaseDB(string sConnectionString) : base(sConnectionString) { }

        public DbSet<PlusCountry> PlusCountries { get; set; }
        public DbSet<PlusState> PlusStates { get; set; }
        public DbSet<PlusZipCode> PlusZipCodes { get; set; }
        public DbSet<PlusEnrollmentCode> PlusEnrollmentCodes { get; set; }
        public DbSet<PlusWebUser> PlusWebUser { get; set; }
        public DbSet<PlusSecurePayment> PlusSecurePayments { get; set; }
        public DbSet<PlusConvictionLevelType> PlusConvictionLevelTypes { get; set; }
        public DbSet<PlusRegion> PlusRegions { get; set; }
        public DbSet<PlusMonitorXREF> PlusMonitorXREFs { get; set; }
        public DbSet<PlusMonitorProgramFilterXREF> PlusMonitorProgramFilterXREFs { get; set; }
        public DbSet<PlusEmailReportTypeEventCodeXREF> PlusEmailReportTypeEventCodeXREFs { get; set; }

        /// <summary>
        /// EF Core builds the model once per context type and caches it, so this runs at first use,
        /// not per instance. The conversion stores null or empty text as NULL and "1234" as 1234,
        /// and reads 1234 back as "1234"; a NULL column gives a null TechNumber, since EF Core
        /// passes no nulls to converters. The text must be empty or an integer, or int.Parse throws
        /// when the row is saved.
        /// </summary>
        protected override void OnModelCreating(ModelBuilder oModelBuilder)
        {
            // The column is a number (WebUserDO.TechNumber); the row carries it as text.
            oModelBuilder.Entity<PlusWebUser>().Property(w => w.TechNumber)
                .HasConversion(s => string.IsNullOrEmpty(s) ? (int?)null : int.Parse(s), i => i.ToString());
            // The base call applies the shared lower-case naming of cLinqContext; leaving it out
            // would skip that naming for this model.
            base.OnModelCreating(oModelBuilder);
        }
    }

    /// <summary>
    /// The table name is given in lower case, matching the naming the context applies to the
    /// columns.
    /// </summary>
    [Table("country")]
    public class PlusCountry
    {
        /// <summary>
        /// By EF Core convention an integer key like this one is generated by the database on
        /// insert, so a new row leaves it 0 and holds the new id after SubmitChanges.
        /// </summary>
        [Key] public int CountryID { get; set; }
        public string Description { get; set; }
        public string Code { get; set; }
        public bool UsesState { get; set; }
        public int AddBy { get; set; }
        /// <summary>
        /// AddDT and ModDT are not nullable; a new row not given them saves DateTime.MinValue.
        /// </summary>
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public int RegionID { get; set; }
        public string GoogleCode { get; set; }
    }

    [Table("state")]
    public class PlusState
    {
        [Key] public int StateID { get; set; }
        /// <summary>
        /// A plain column: no foreign key or navigation to PlusCountry is declared, so EF Core adds
        /// no join or constraint for it.
        /// </summary>
        public int CountryID { get; set; }
        public string Name { get; set; }
        public string ShortName { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public int RegionID { get; set; }
        public bool CountryDefault { get; set; }
    }

    [Table("zipcode")]
    public class PlusZipCode
    {
        /// <summary>
        /// A long key, unlike the int keys of the other tables; it is generated on insert the same
        /// way.
        /// </summary>
        [Key] public long ZipCodeID { get; set; }
        public string ZipCode { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string ZipPlus4 { get; set; }
        public int Count { get; set; }
        public int CountryID { get; set; }
    }

    [Table("enrollmentcode")]
    public class PlusEnrollmentCode
    {
        [Key] public int EnrollmentCodeId { get; set; }
        public string EnrollmentCode { get; set; }
        public string Description { get; set; }
        public int RegionId { get; set; }
        public int LocationId { get; set; }
        public int FeeGroupId { get; set; }
        public int PartnerId { get; set; }
        public bool Active { get; set; }
        public decimal CreditAmount { get; set; }
    }

    [Table("webuser")]
    public class PlusWebUser
    {
        [Key] public int WebUserID { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public bool Active { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string ZipExtra { get; set; }
        public string County { get; set; }
        public string Country { get; set; }
        public string EmailAddress { get; set; }
        public string Phone { get; set; }
        public string CellPhone { get; set; }
        public string Fax { get; set; }
        public int MobileCarrierID { get; set; }
        public int WebUserTypeID { get; set; }
        public bool Locked { get; set; }
        public int InvalidAttempts { get; set; }
        public bool MustChangePW { get; set; }
        public DateTime PasswordChangeDT { get; set; }
        public DateTime LastAccessDT { get; set; }
        public int LastLocationID { get; set; }
        public int CreationLocationID { get; set; }
        public string LastPublicIP { get; set; }
        public string DefaultPage { get; set; }
        /// <summary>
        /// Text here but a number in the table; the conversion in PlusBaseDB.OnModelCreating
        /// translates between the two.
        /// </summary>
        public string TechNumber { get; set; }
        public string StateTechID { get; set; }
        public int BrandId { get; set; }
        public string Comment { get; set; }
        public bool AllowEmail { get; set; }
        public bool AllowIndirectEmail { get; set; }
        public bool SendAppointmentReports { get; set; }
        public bool SendEventLogReports { get; set; }
        public bool SendMissedAppointmentReports { get; set; }
        public bool SendScheduledReports { get; set; }
        public bool SendSystemMessages { get; set; }
        public bool SendWirelessEventReports { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }

    [Table("securepayment")]
    public class PlusSecurePayment
    {
        [Key] public int SecurePaymentID { get; set; }
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
        public int ServiceID { get; set; }
        public int LocationID { get; set; }
        public int DayQuantity { get; set; }
        public decimal AmountDue { get; set; }
        public string TextPhoneNumber { get; set; }
        public string SecureLink { get; set; }
        public string AuthCode { get; set; }
        public string GateID { get; set; }
        /// <summary>
        /// ApprovedAmount and PaidDate are nullable and can carry NULL; every other amount and date
        /// of this row holds a value.
        /// </summary>
        public decimal? ApprovedAmount { get; set; }
        public DateTime? PaidDate { get; set; }
        public int AddBy { get; set; }
        /// <summary>
        /// This table's add and mod columns are named AddDate and ModDate, not AddDT and ModDT as
        /// in the other tables.
        /// </summary>
        public DateTime AddDate { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDate { get; set; }
    }

    [Table("convictionleveltype")]
    public class PlusConvictionLevelType
    {
        [Key] public int ConvictionLevelTypeID { get; set; }
        public string Description { get; set; }
    }

    [Table("region")]
    public class PlusRegion
    {
        [Key] public int RegionID { get; set; }
        /// <summary>
        /// Nullable, unlike every other id in these entities, so a row may hold no ParentRegionID.
        /// </summary>
        public int? ParentRegionID { get; set; }
        public int RegionTypeID { get; set; }
        public string Description { get; set; }
    }

    [Table("monitorxref")]
    public class PlusMonitorXREF
    {
        [Key] public int MonitorXREFID { get; set; }
        /// <summary>
        /// The model declares no unique index on these ids, so EF Core does not stop the same
        /// combination from being added twice.
        /// </summary>
        public int WebUserID { get; set; }
        public long ClientID { get; set; }
        public int RegionID { get; set; }
    }

    [Table("monitorprogramfilterxref")]
    public class PlusMonitorProgramFilterXREF
    {
        [Key] public int MonitorProgramFilterXREFID { get; set; }
        public int ReportProgramFilterID { get; set; }
        public int WebUserID { get; set; }
    }

    [Table("emailreporttypeeventcodexref")]
    public class PlusEmailReportTypeEventCodeXREF
    {
        [Key] public int EmailReportTypeEventCodeXREFID { get; set; }
        public int EmailReportTypeID { get; set; }
        public int EventLogCodeID { get; set; }
    }
}

namespace PlusDataMgr
{
    /// <summary>
    /// What the managers' LINQ contexts share: an EF Core context on PostgreSQL built from a connection string,
    /// lower-case table and column names, and SubmitChanges saving what was changed or inserted.
    /// </summary>
    public abstract class cLinqContext : DbContext
    {
        /// <summary>
        /// Read only by OnConfiguring; each context keeps its own string, so contexts on different
        /// databases can share this base.
        /// </summary>
        private readonly string m_sConnectionString;

        protected cLinqContext(string sConnectionString)
        {
            m_sConnectionString = sConnectionString;
        }

        /// <summary>
        /// Writes every tracked insert and change in one SaveChanges call, which EF Core runs in
        /// one transaction by default; the count of written rows it returns is dropped.
        /// </summary>
        public void SubmitChanges()
        {
            SaveChanges();
        }

        protected override void OnConfiguring(DbContextOptionsBuilder oOptions)
        {
            // Called by EF Core when the context is first used; no options come from outside, so a
            // context of this base is configured only from its string.
            oOptions.UseNpgsql(m_sConnectionString);
        }

        protected override void OnModelCreating(ModelBuilder oModelBuilder)
        {
            // A derived context must call this through base.OnModelCreating, as PlusBaseDB does,
            // or the naming is not applied to its model.
            cContextNaming.LowerCaseNames(oModelBuilder);
        }
    }

    /// <summary>The LINQ table call the managers make on the contexts' sets.</summary>
    public static class cTableExtensions
    {
        /// <summary>Marks the row for insertion at the next SubmitChanges.</summary>
        public static void InsertOnSubmit<T>(this Microsoft.EntityFrameworkCore.DbSet<T> oTable, T oRow) where T : class
        {
            // Only marks the row as Added in the change tracker; nothing reaches the database
            // until SubmitChanges, and a generated key is filled in only then.
            oTable.Add(oRow);
        }
    }
}
