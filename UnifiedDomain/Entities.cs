/*
 * Maps the unified option repository's tables to entity classes for EF Core. Most of them derive
 * from cLazyEntity, and every navigation getter in them routes through Nav, which loads that
 * navigation on first read when EF Core supplied a loader. EF Core supplies the loader only
 * through the private constructors, so entities it materializes lazy-load while entities built
 * with new do not. Collection backing fields start as empty lists, so a new entity can have
 * children added without a null check. Keys and relationships these classes cannot express alone
 * are set in UnifiedContext.OnModelCreating.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Microsoft.EntityFrameworkCore.Infrastructure;

namespace UnifiedDomain
{
    /// <summary>
    /// An entity whose navigations load from the database on first read, when EF Core made it (EF Core gives
    /// such entities its loader through the constructor); one made with new holds what it was given.
    /// </summary>
    public abstract class cLazyEntity
    {
        /// <summary>
        /// Set only by the loader constructor. It stays null for an entity built with new, and
        /// Nav's null-conditional call then skips loading.
        /// </summary>
        private readonly ILazyLoader m_oLoader;

        /// <summary>
        /// Used by the public constructors of derived classes. It leaves the loader null, so
        /// navigations return exactly what was assigned.
        /// </summary>
        protected cLazyEntity() { }

        /// <summary>
        /// EF Core recognises a constructor parameter of type ILazyLoader and injects its loader
        /// here when it materializes an entity from a query.
        /// </summary>
        protected cLazyEntity(ILazyLoader oLoader) { m_oLoader = oLoader; }

        /// <summary>
        /// The compiler fills sNavigation with the calling property's name. For example, the
        /// Jurisdiction getter passes "Jurisdiction", which must equal the navigation's name in the
        /// EF model. The backing fields follow EF Core's m_ plus property name convention, so the
        /// loader writes into the same field that oField refers to.
        /// </summary>
        protected T Nav<T>(ref T oField, [CallerMemberName] string sNavigation = null) where T : class
        {
            // Runs before the field is read, so a navigation loaded by this call is already in the
            // field when it is returned. EF Core's loader skips a navigation it has already marked
            // as loaded, so repeated reads do not query again.
            m_oLoader?.Load(this, sNavigation);
            return oField;
        }
    }

    /// <summary>A set of option values of a jurisdiction, or of one of its locations (LocationId above 0).</summary>
    public class UnitOptionSetting : cLazyEntity
    {
        /// <summary>
        /// Starts empty instead of null, so the getter on a new, unloaded entity returns an empty
        /// collection.
        /// </summary>
        private ICollection<UnitOptionSetting_UnitOption> m_UnitOptionSetting_UnitOption = new List<UnitOptionSetting_UnitOption>();
        private Jurisdiction m_Jurisdiction;
        private Location m_Location;
        private WebUser m_WebUser;

        public UnitOptionSetting() { }
        /// <summary>
        /// Private because only EF Core calls it, through the loader injection described on
        /// cLazyEntity.
        /// </summary>
        private UnitOptionSetting(ILazyLoader oLoader) : base(oLoader) { }

        public int UnitOptionSettingId { get; set; }
        public string JurisdictionId { get; set; }
        public int LocationId { get; set; }
        public bool DefaultSetting { get; set; }
        public bool Hidden { get; set; }
        public string OptionDescription { get; set; }
        public int? ClientTypeId { get; set; }
        /// <summary>
        /// UnifiedContext makes AddBy the foreign key of the WebUser navigation, so WebUser is the
        /// user whose id is in AddBy.
        /// </summary>
        public int AddBy { get; set; }
        public DateTime AddDate { get; set; }
        public int ModifyBy { get; set; }
        public DateTime ModifyDate { get; set; }

        /// <summary>
        /// Like every navigation getter here, it returns the backing field after Nav has had the
        /// chance to load it.
        /// </summary>
        public virtual ICollection<UnitOptionSetting_UnitOption> UnitOptionSetting_UnitOption { get => Nav(ref m_UnitOptionSetting_UnitOption); set => m_UnitOptionSetting_UnitOption = value; }
        public virtual Jurisdiction Jurisdiction { get => Nav(ref m_Jurisdiction); set => m_Jurisdiction = value; }
        public virtual Location Location { get => Nav(ref m_Location); set => m_Location = value; }
        public virtual WebUser WebUser { get => Nav(ref m_WebUser); set => m_WebUser = value; }
    }

    /// <summary>One option of a set, with its value (text; UnitOption says how to read it).</summary>
    public class UnitOptionSetting_UnitOption : cLazyEntity
    {
        private UnitOption m_UnitOption;
        private UnitOptionSetting m_UnitOptionSetting;
        private Jurisdiction m_Jurisdiction;

        public UnitOptionSetting_UnitOption() { }
        private UnitOptionSetting_UnitOption(ILazyLoader oLoader) : base(oLoader) { }

        public int UnitOptionSettingId { get; set; }
        public int UnitOptionId { get; set; }
        public string JurisdictionId { get; set; }
        /// <summary>
        /// Stored as text whatever the option's type. For example, a numeric option's value is held
        /// as its digits in a string.
        /// </summary>
        public string Value { get; set; }

        public virtual UnitOption UnitOption { get => Nav(ref m_UnitOption); set => m_UnitOption = value; }
        public virtual UnitOptionSetting UnitOptionSetting { get => Nav(ref m_UnitOptionSetting); set => m_UnitOptionSetting = value; }
        public virtual Jurisdiction Jurisdiction { get => Nav(ref m_Jurisdiction); set => m_Jurisdiction = value; }
    }

    /// <summary>A handset option: its unified and device names, default value and how the value is stored.</summary>
    public class UnitOption : cLazyEntity
    {
        private ICollection<UnitOption_UnitOptionType> m_UnitOptionTypes = new List<UnitOption_UnitOptionType>();
        private ICollection<UnitOptionGroup_UnitOption> m_UnitOptionGroup_UnitOption = new List<UnitOptionGroup_UnitOption>();

        public UnitOption() { }
        private UnitOption(ILazyLoader oLoader) : base(oLoader) { }

        public int UnitOptionId { get; set; }
        public string UnitOptionName { get; set; }
        public string DeviceOptionName { get; set; }
        public string DefaultValue { get; set; }
        public string UnifiedValueType { get; set; }
        public string ValueType { get; set; }
        public string UnitOptionDbStorageUnit { get; set; }

        /// <summary>The set types (1 jurisdiction, 2 location) the option belongs to.</summary>
        public virtual ICollection<UnitOption_UnitOptionType> UnitOptionTypes { get => Nav(ref m_UnitOptionTypes); set => m_UnitOptionTypes = value; }
        public virtual ICollection<UnitOptionGroup_UnitOption> UnitOptionGroup_UnitOption { get => Nav(ref m_UnitOptionGroup_UnitOption); set => m_UnitOptionGroup_UnitOption = value; }
    }

    /// <summary>
    /// Plain class with no loader. UnifiedContext keys it on both ids, so each option and type pair
    /// appears at most once.
    /// </summary>
    public class UnitOption_UnitOptionType
    {
        public int UnitOptionId { get; set; }
        public int UnitOptionTypeId { get; set; }
    }

    /// <summary>A display group of options; top groups have no parent.</summary>
    public class UnitOptionGroup
    {
        public int UnitOptionGroupId { get; set; }
        /// <summary>
        /// Null marks a top group. A non-null value names another group's UnitOptionGroupId.
        /// </summary>
        public int? UnitOptionGroupParentId { get; set; }
        public string Description { get; set; }
    }

    /// <summary>
    /// UnifiedContext keys it on group and option together, so an option can sit in several groups
    /// but only once in each.
    /// </summary>
    public class UnitOptionGroup_UnitOption : cLazyEntity
    {
        private UnitOptionGroup m_UnitOptionGroup;
        private UnitOption m_UnitOption;

        public UnitOptionGroup_UnitOption() { }
        private UnitOptionGroup_UnitOption(ILazyLoader oLoader) : base(oLoader) { }

        public int UnitOptionGroupId { get; set; }
        public int UnitOptionId { get; set; }

        public virtual UnitOptionGroup UnitOptionGroup { get => Nav(ref m_UnitOptionGroup); set => m_UnitOptionGroup = value; }
        public virtual UnitOption UnitOption { get => Nav(ref m_UnitOption); set => m_UnitOption = value; }
    }

    /// <summary>
    /// No navigations. It is reached from FirmwareRevision_UnitOption.
    /// </summary>
    public class FirmwareRevision
    {
        public int FirmwareRevisionId { get; set; }
        public string DisplayDescription { get; set; }
    }

    /// <summary>The firmware revisions that support an option.</summary>
    public class FirmwareRevision_UnitOption : cLazyEntity
    {
        private FirmwareRevision m_FirmwareRevision;

        public FirmwareRevision_UnitOption() { }
        private FirmwareRevision_UnitOption(ILazyLoader oLoader) : base(oLoader) { }

        public int FirmwareRevisionId { get; set; }
        /// <summary>
        /// Held as an id only; there is no UnitOption navigation on this class.
        /// </summary>
        public int UnitOptionId { get; set; }

        public virtual FirmwareRevision FirmwareRevision { get => Nav(ref m_FirmwareRevision); set => m_FirmwareRevision = value; }
    }

    /// <summary>An option value set for one client (ClientId is the Plus client id).</summary>
    public class Client_UnitOption : cLazyEntity
    {
        private UnitOption m_UnitOption;

        public Client_UnitOption() { }
        private Client_UnitOption(ILazyLoader oLoader) : base(oLoader) { }

        /// <summary>
        /// A long, unlike the int ids elsewhere. With UnitOptionId it forms the key, so a client
        /// has at most one value per option.
        /// </summary>
        public long ClientId { get; set; }
        public int UnitOptionId { get; set; }
        public string Value { get; set; }

        public virtual UnitOption UnitOption { get => Nav(ref m_UnitOption); set => m_UnitOption = value; }
    }

    public class Location : cLazyEntity
    {
        private LocationExtended m_LocationExtended;
        private Jurisdiction m_Jurisdiction;
        private ICollection<UnitOptionSetting> m_UnitOptionSettings = new List<UnitOptionSetting>();

        public Location() { }
        private Location(ILazyLoader oLoader) : base(oLoader) { }

        public int LocationId { get; set; }
        public string JurisdictionId { get; set; }
        public string Name { get; set; }
        public int? TimeZoneAdjust { get; set; }
        public bool? DaylightSavingsTime { get; set; }

        /// <summary>
        /// One-to-one, keyed by the same LocationId (see UnifiedContext). It reads as null when no
        /// extended row exists.
        /// </summary>
        public virtual LocationExtended LocationExtended { get => Nav(ref m_LocationExtended); set => m_LocationExtended = value; }
        public virtual Jurisdiction Jurisdiction { get => Nav(ref m_Jurisdiction); set => m_Jurisdiction = value; }
        public virtual ICollection<UnitOptionSetting> UnitOptionSettings { get => Nav(ref m_UnitOptionSettings); set => m_UnitOptionSettings = value; }
    }

    /// <summary>The Plus location (OrgDatabaseId) a unified location stands for.</summary>
    public class LocationExtended
    {
        /// <summary>
        /// Both the primary key and the foreign key to Location.
        /// </summary>
        public int LocationId { get; set; }
        public int OrgDatabaseId { get; set; }
    }

    public class Jurisdiction : cLazyEntity
    {
        private JurisdictionExtended m_JurisdictionExtended;
        private ICollection<UnitOptionSetting> m_UnitOptionSettings = new List<UnitOptionSetting>();

        public Jurisdiction() { }
        private Jurisdiction(ILazyLoader oLoader) : base(oLoader) { }

        /// <summary>
        /// A string key, so every JurisdictionId field that refers to it is a string too.
        /// </summary>
        public string JurisdictionId { get; set; }
        public int CompanyId { get; set; }
        public string Name { get; set; }
        public bool OnlineRequired { get; set; }
        public int StateRegionId { get; set; }
        public bool CameraRequired { get; set; }

        public virtual JurisdictionExtended JurisdictionExtended { get => Nav(ref m_JurisdictionExtended); set => m_JurisdictionExtended = value; }
        public virtual ICollection<UnitOptionSetting> UnitOptionSettings { get => Nav(ref m_UnitOptionSettings); set => m_UnitOptionSettings = value; }
    }

    /// <summary>The Plus jurisdiction id (OrgDatabaseId, as text) a unified jurisdiction stands for.</summary>
    public class JurisdictionExtended
    {
        /// <summary>
        /// Both the primary key and the foreign key to Jurisdiction.
        /// </summary>
        public string JurisdictionId { get; set; }
        public string OrgDatabaseId { get; set; }
    }

    /// <summary>
    /// Referenced by UnitOptionSetting through AddBy. It has no navigations of its own.
    /// </summary>
    public class WebUser
    {
        public int WebUserId { get; set; }
        public string UserName { get; set; }
        public bool Active { get; set; }
    }

    /// <summary>The Plus web user (OrgDatabaseId) a unified web user stands for.</summary>
    public class WebUserExtended
    {
        /// <summary>
        /// UnifiedContext keys it on WebUserId and configures no navigation for it, so it is read
        /// by id.
        /// </summary>
        public int WebUserId { get; set; }
        public int OrgDatabaseId { get; set; }
    }

    /// <summary>
    /// Looked up by EventLogCodeTypeId to turn a log code into its Description.
    /// </summary>
    public class EventLogCodeType
    {
        public int EventLogCodeTypeId { get; set; }
        public string Description { get; set; }
    }

    /// <summary>Named by the unified business classes' imports; nothing reads it yet.</summary>
    public class Scheduler { }

    /// <summary>Named by the unified business classes' imports; nothing reads it yet.</summary>
    public class Version { }
}
