/*
 * Maps four tables of a jurisdiction database onto Entity Framework Core entities and exposes each
 * one as a DbSet on PlusJurDB. PlusJurDB takes its connection handling from its base class
 * cLinqContext, which it gives the connection string. Each entity class names its table through
 * the Table attribute and its primary key through Key, and its other properties map to columns of
 * the same name. Client ids are long in every entity, while row ids and the AddBy and ModBy user
 * ids are int.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Microsoft.EntityFrameworkCore;

namespace PlusDataMgr.PlusJurContext
{
    /// <summary>A jurisdiction database's tables the managers read and write through LINQ.</summary>
    public class PlusJurDB : cLinqContext
    {
        /// <summary>
        /// The connection string is only passed on to cLinqContext; this class adds no setup of its
        /// own.
        /// </summary>
        public PlusJurDB(string sConnectionString) : base(sConnectionString) { }

        /// <summary>
        /// LINQ queries go through these DbSet property names, but each entity's Table attribute,
        /// not the property name, decides which table is read.
        /// </summary>
        public DbSet<PlusContact> LSContacts { get; set; }
        public DbSet<PlusClientComment> LSClientComments { get; set; }
        public DbSet<PlusInvoiceSnapshot> LSInvoiceSnapshots { get; set; }
        public DbSet<PlusMMUTestTimeAudit> LSMMUTestTimeAudits { get; set; }
    }

    [Table("contact")]
    public class PlusContact
    {
        [Key] public int ContactID { get; set; }
        public long ClientID { get; set; }
        public int ContactTypeID { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string ZipExtra { get; set; }
        public string Country { get; set; }
        public string Phone1 { get; set; }
        public string Phone2 { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }

    [Table("clientcomment")]
    public class PlusClientComment
    {
        [Key] public int ClientCommentID { get; set; }
        public long ClientID { get; set; }
        public string Comments { get; set; }
        /// <summary>
        /// This is nullable, so a comment row may have no comment type.
        /// </summary>
        public int? ClientCommentTypeID { get; set; }
        public bool PublicComment { get; set; }
        public bool IsSticky { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }

    [Table("invoicesnapshot")]
    public class PlusInvoiceSnapshot
    {
        [Key] public int InvoiceSnaphotID { get; set; }
        public int InvoiceID { get; set; }
        /// <summary>
        /// ClientID and Balance are nullable here, so a snapshot row can lack either one; InvoiceID
        /// cannot be null.
        /// </summary>
        public long? ClientID { get; set; }
        public decimal? Balance { get; set; }
    }

    [Table("mmutesttimeaudit")]
    public class PlusMMUTestTimeAudit
    {
        [Key] public int MMUTestTimeAuditId { get; set; }
        public int MMUTestTimeID { get; set; }
        public long ClientID { get; set; }
        /// <summary>
        /// StartTime and EndTime are TimeSpan values, so they hold times with no date part.
        /// </summary>
        public TimeSpan StartTime { get; set; }
        public TimeSpan EndTime { get; set; }
        public int Window { get; set; }
        public string Days { get; set; }
        public bool NoPrompt { get; set; }
        public bool Active { get; set; }
        public bool IsRandom { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public string SystemUser { get; set; }
        public string PCName { get; set; }
        public DateTime AuditDT { get; set; }
    }
}
