/*
 * Minimal types for tables the model reaches only through navigation properties. Each pair is a
 * [Serializable] DO that holds the key and an empty entity subclass that derives from it.
 * [Serializable] is not inherited, so the subclasses are not themselves marked serializable. Every
 * DO has a single int key except three: AdministrativeFeeDO adds RegionID and ServiceID,
 * CTViolationTypeDO uses a string key, and RegionDO adds Description and ParentRegionID.
 * MonitorXREF navigates to Region, and LanguageDO's key shares its name with the LanguageID
 * columns of EventLogCodeDO and NameSuffixLanguageDO.
 */
using System;

namespace PlusDomain
{
    // Tables the model reaches only through navigation properties: their key, and the entity half.
    [Serializable]
    public class AdministrativeFeeDO
    {
        /// <summary>
        /// No amount is held here; the type records only which region and service a fee belongs to.
        /// </summary>
        public int AdministrativeFeeID { get; set; }
        /// <summary>The conviction state the fee applies in, and the service it is billed as.</summary>
        public int RegionID { get; set; }
        /// <summary>
        /// Non-nullable, so every fee names a service, and an unset value reads as 0.
        /// </summary>
        public int ServiceID { get; set; }
    }

    /// <summary>
    /// Entity half with no members. Code that needs the serializable form should hold
    /// AdministrativeFeeDO, since the attribute stops at the base.
    /// </summary>
    public class AdministrativeFee : AdministrativeFeeDO
    {
    }

    [Serializable]
    public class AppointmentAuditDO
    {
        /// <summary>
        /// The audit rows here are held only by their key, and a new instance has key 0 until one
        /// is assigned.
        /// </summary>
        public int AppointmentAuditID { get; set; }
    }

    public class AppointmentAudit : AppointmentAuditDO
    {
    }

    [Serializable]
    public class AppointmentStatuDO
    {
        /// <summary>
        /// The key name carries an s that the class name lacks, so match on AppointmentStatusID,
        /// not on the type name plus ID.
        /// </summary>
        public int AppointmentStatusID { get; set; }
    }

    public class AppointmentStatu : AppointmentStatuDO
    {
    }

    [Serializable]
    public class BayNormalHourDO
    {
        public int BayNormalHourID { get; set; }
    }

    public class BayNormalHour : BayNormalHourDO
    {
    }

    [Serializable]
    public class BuildDO
    {
        public int BuildID { get; set; }
    }

    public class Build : BuildDO
    {
    }

    [Serializable]
    public class CalibrationDO
    {
        public int CalibrationID { get; set; }
    }

    public class Calibration : CalibrationDO
    {
    }

    [Serializable]
    public class ClientAuditDO
    {
        public int ClientAuditID { get; set; }
    }

    public class ClientAudit : ClientAuditDO
    {
    }

    [Serializable]
    public class ClientOptionAuditDO
    {
        public int ClientOptionAuditID { get; set; }
    }

    public class ClientOptionAudit : ClientOptionAuditDO
    {
    }

    [Serializable]
    public class ClientStatuDO
    {
        /// <summary>
        /// As with AppointmentStatuDO, the key is ClientStatusID rather than the class name plus
        /// ID.
        /// </summary>
        public int ClientStatusID { get; set; }
    }

    public class ClientStatu : ClientStatuDO
    {
    }

    [Serializable]
    public class ContactDO
    {
        public int ContactID { get; set; }
    }

    public class Contact : ContactDO
    {
    }

    [Serializable]
    public class COReportDO
    {
        public int COReportID { get; set; }
    }

    public class COReport : COReportDO
    {
    }

    [Serializable]
    public class CTReturnDO
    {
        public int CTReturnID { get; set; }
    }

    public class CTReturn : CTReturnDO
    {
    }

    [Serializable]
    public class CTViolationTypeDO
    {
        /// <summary>
        /// This is a string key, unlike the int keys elsewhere in this file. It defaults to null
        /// rather than 0, and string equality is ordinal and case-sensitive, so keys A and a name
        /// different rows.
        /// </summary>
        public string CTViolationTypeID { get; set; }
    }

    public class CTViolationType : CTViolationTypeDO
    {
    }

    [Serializable]
    public class EmailedAppointmentDO
    {
        public int EmailedAppointmentID { get; set; }
    }

    public class EmailedAppointment : EmailedAppointmentDO
    {
    }

    [Serializable]
    public class EmailedMissedAppointmentDO
    {
        public int EmailedMissedAppointmentID { get; set; }
    }

    public class EmailedMissedAppointment : EmailedMissedAppointmentDO
    {
    }

    [Serializable]
    public class EmailedReportEventlogDO
    {
        /// <summary>
        /// This key and EmailedReportEventlogDetailID below are separate keys of two types, so a
        /// detail row cannot be looked up by the parent's ID through these types alone.
        /// </summary>
        public int EmailedReportEventlogID { get; set; }
    }

    public class EmailedReportEventlog : EmailedReportEventlogDO
    {
    }

    [Serializable]
    public class EmailedReportEventlogDetailDO
    {
        public int EmailedReportEventlogDetailID { get; set; }
    }

    public class EmailedReportEventlogDetail : EmailedReportEventlogDetailDO
    {
    }

    [Serializable]
    public class EmailLogDO
    {
        public int EmailLogID { get; set; }
    }

    public class EmailLog : EmailLogDO
    {
    }

    [Serializable]
    public class EmailReportParamDO
    {
        public int EmailReportParamID { get; set; }
    }

    public class EmailReportParam : EmailReportParamDO
    {
    }

    [Serializable]
    public class EmailReportTypeDO
    {
        public int EmailReportTypeID { get; set; }
    }

    public class EmailReportType : EmailReportTypeDO
    {
    }

    [Serializable]
    public class EnrolleeDO
    {
        public int EnrolleeID { get; set; }
    }

    public class Enrollee : EnrolleeDO
    {
    }

    [Serializable]
    public class EnrolleeAppointmentDO
    {
        public int EnrolleeAppointmentID { get; set; }
    }

    public class EnrolleeAppointment : EnrolleeAppointmentDO
    {
    }

    [Serializable]
    public class EnrolleeVehicleDO
    {
        public int EnrolleeVehicleID { get; set; }
    }

    public class EnrolleeVehicle : EnrolleeVehicleDO
    {
    }

    [Serializable]
    public class EventLogDetailDO
    {
        /// <summary>
        /// This is an int key, while MDEventDO.EventlogDetailID is a long?. Moving a value from
        /// there needs an explicit cast, and in unchecked arithmetic a value of 2,147,483,648 wraps
        /// to -2,147,483,648.
        /// </summary>
        public int EventLogDetailID { get; set; }
    }

    public class EventLogDetail : EventLogDetailDO
    {
    }

    [Serializable]
    public class EventLogRealTimeDO
    {
        public int EventLogRealTimeID { get; set; }
    }

    public class EventLogRealTime : EventLogRealTimeDO
    {
    }

    [Serializable]
    public class EventLogRealTimeHeaderDO
    {
        public int EventLogRealTimeHeaderID { get; set; }
    }

    public class EventLogRealTimeHeader : EventLogRealTimeHeaderDO
    {
    }

    [Serializable]
    public class EventLogServiceXREFDO
    {
        public int EventLogServiceXREFID { get; set; }
    }

    public class EventLogServiceXREF : EventLogServiceXREFDO
    {
    }

    [Serializable]
    public class FeeDO
    {
        public int FeeID { get; set; }
    }

    public class Fee : FeeDO
    {
    }

    [Serializable]
    public class FeeGroupTypeDO
    {
        public int FeeGroupTypeID { get; set; }
    }

    public class FeeGroupType : FeeGroupTypeDO
    {
    }

    [Serializable]
    public class FileDefDO
    {
        public int FileDefID { get; set; }
    }

    public class FileDef : FileDefDO
    {
    }

    [Serializable]
    public class FLNotifyDO
    {
        public int FLNotifyID { get; set; }
    }

    public class FLNotify : FLNotifyDO
    {
    }

    [Serializable]
    public class FLNotifyTypeDO
    {
        public int FLNotifyTypeID { get; set; }
    }

    public class FLNotifyType : FLNotifyTypeDO
    {
    }

    [Serializable]
    public class ForumMessageDO
    {
        public int ForumMessageID { get; set; }
    }

    public class ForumMessage : ForumMessageDO
    {
    }

    [Serializable]
    public class InvoiceDO
    {
        public int InvoiceID { get; set; }
    }

    public class Invoice : InvoiceDO
    {
    }

    [Serializable]
    public class JurisdictionOptionDO
    {
        public int JurisdictionOptionID { get; set; }
    }

    public class JurisdictionOption : JurisdictionOptionDO
    {
    }

    [Serializable]
    public class LanguageDO
    {
        /// <summary>
        /// Key matched by name to the LanguageID columns of EventLogCodeDO and
        /// NameSuffixLanguageDO, which use it to pick one language's text.
        /// </summary>
        public int LanguageID { get; set; }
    }

    public class Language : LanguageDO
    {
    }

    [Serializable]
    public class LocationDocumentDO
    {
        public int LocationDocumentID { get; set; }
    }

    public class LocationDocument : LocationDocumentDO
    {
    }

    [Serializable]
    public class LockoutDO
    {
        public int LockoutID { get; set; }
    }

    public class Lockout : LockoutDO
    {
    }

    [Serializable]
    public class MailInstallDO
    {
        /// <summary>
        /// Key of the mail install row. Its status type, MailInstallStatuDO, is a separate type
        /// that holds only MailInstallStatusID.
        /// </summary>
        public int MailInstallID { get; set; }
    }

    public class MailInstall : MailInstallDO
    {
    }

    [Serializable]
    public class MANotifyReceiverDO
    {
        public int MANotifyReceiverID { get; set; }
    }

    public class MANotifyReceiver : MANotifyReceiverDO
    {
    }

    [Serializable]
    public class MIAnnualReportRequestDO
    {
        public int MIAnnualReportRequestID { get; set; }
    }

    public class MIAnnualReportRequest : MIAnnualReportRequestDO
    {
    }

    [Serializable]
    public class MIClientDO
    {
        public int MIClientID { get; set; }
    }

    public class MIClient : MIClientDO
    {
    }

    [Serializable]
    public class MIEventTypeDO
    {
        public int MIEventTypeID { get; set; }
    }

    public class MIEventType : MIEventTypeDO
    {
    }

    [Serializable]
    public class MIMissedAptViolationDO
    {
        public int MIMissedAptViolationID { get; set; }
    }

    public class MIMissedAptViolation : MIMissedAptViolationDO
    {
    }

    [Serializable]
    public class MIReportDO
    {
        public int MIReportID { get; set; }
    }

    public class MIReport : MIReportDO
    {
    }

    [Serializable]
    public class MIThirdMissedAptViolationDO
    {
        public int MIThirdMissedAptViolationID { get; set; }
    }

    public class MIThirdMissedAptViolation : MIThirdMissedAptViolationDO
    {
    }

    [Serializable]
    public class MMUInstallDO
    {
        public int MMUInstallID { get; set; }
    }

    public class MMUInstall : MMUInstallDO
    {
    }

    [Serializable]
    public class MMUTestTimeDO
    {
        public int MMUTestTimeID { get; set; }
    }

    public class MMUTestTime : MMUTestTimeDO
    {
    }

    [Serializable]
    public class MN30DayAnniversaryDO
    {
        public int MN30DayAnniversaryID { get; set; }
    }

    public class MN30DayAnniversary : MN30DayAnniversaryDO
    {
    }

    [Serializable]
    public class MNReportTypeDO
    {
        public int MNReportTypeID { get; set; }
    }

    public class MNReportType : MNReportTypeDO
    {
    }

    [Serializable]
    public class MNStartUpViolationDO
    {
        public int MNStartUpViolationID { get; set; }
    }

    public class MNStartUpViolation : MNStartUpViolationDO
    {
    }

    [Serializable]
    public class MNToReportDO
    {
        public int MNToReportID { get; set; }
    }

    public class MNToReport : MNToReportDO
    {
    }

    [Serializable]
    public class MOCaseStatuDO
    {
        /// <summary>
        /// Key spelled MOCaseStatusID, with the s that the class name drops.
        /// </summary>
        public int MOCaseStatusID { get; set; }
    }

    public class MOCaseStatu : MOCaseStatuDO
    {
    }

    [Serializable]
    public class ModelDO
    {
        /// <summary>
        /// An int key, unrelated by type to the string Model that SCReportDO stores. A report keeps
        /// the model as text, not as this key.
        /// </summary>
        public int ModelID { get; set; }
    }

    public class Model : ModelDO
    {
    }

    [Serializable]
    public class MOErrorDO
    {
        public int MOErrorID { get; set; }
    }

    public class MOError : MOErrorDO
    {
    }

    [Serializable]
    public class MOIIDErrorDO
    {
        public int MOIIDErrorID { get; set; }
    }

    public class MOIIDError : MOIIDErrorDO
    {
    }

    [Serializable]
    public class MOMalfunctionDO
    {
        public int MOMalfunctionID { get; set; }
    }

    public class MOMalfunction : MOMalfunctionDO
    {
    }

    [Serializable]
    public class MonitorDetailDO
    {
        public int MonitorDetailID { get; set; }
    }

    public class MonitorDetail : MonitorDetailDO
    {
    }

    [Serializable]
    public class NameSuffixDO
    {
        /// <summary>
        /// NameSuffixLanguageDO repeats this NameSuffixID beside a LanguageID, so one suffix can
        /// carry a description for several languages.
        /// </summary>
        public int NameSuffixID { get; set; }
    }

    public class NameSuffix : NameSuffixDO
    {
    }

    [Serializable]
    public class NEReportFileDO
    {
        public int NEReportFileID { get; set; }
    }

    public class NEReportFile : NEReportFileDO
    {
    }

    [Serializable]
    public class NMDeviceDO
    {
        public int NMDeviceID { get; set; }
    }

    public class NMDevice : NMDeviceDO
    {
    }

    [Serializable]
    public class NMServiceDO
    {
        public int NMServiceID { get; set; }
    }

    public class NMService : NMServiceDO
    {
    }

    [Serializable]
    public class NMVehicleDO
    {
        public int NMVehicleID { get; set; }
    }

    public class NMVehicle : NMVehicleDO
    {
    }

    [Serializable]
    public class OntarioEventTypeDO
    {
        public int OntarioEventTypeID { get; set; }
    }

    public class OntarioEventType : OntarioEventTypeDO
    {
    }

    [Serializable]
    public class OntarioReportDO
    {
        public int OntarioReportID { get; set; }
    }

    public class OntarioReport : OntarioReportDO
    {
    }

    [Serializable]
    public class PreferredContactDO
    {
        public int PreferredContactID { get; set; }
    }

    public class PreferredContact : PreferredContactDO
    {
    }

    [Serializable]
    public class ProgramTypeJurisdictionXrefDO
    {
        public int ProgramTypeJurisdictionXrefID { get; set; }
    }

    public class ProgramTypeJurisdictionXref : ProgramTypeJurisdictionXrefDO
    {
    }

    [Serializable]
    public class RegionDO
    {
        /// <summary>
        /// AdministrativeFeeDO.RegionID and MonitorXREF's Region navigation both refer to rows of
        /// this type.
        /// </summary>
        public int RegionID { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// ParentRegionID is a non-nullable int, so a region with no parent still stores a number,
        /// which is 0 if it is never set.
        /// </summary>
        public int ParentRegionID { get; set; }
    }

    public class Region : RegionDO
    {
    }

    [Serializable]
    public class RepairReasonLanguageDO
    {
        public int RepairReasonLanguageID { get; set; }
    }

    public class RepairReasonLanguage : RepairReasonLanguageDO
    {
    }

    [Serializable]
    public class ReportDO
    {
        public int ReportID { get; set; }
    }

    public class Report : ReportDO
    {
    }

    [Serializable]
    public class ReportProgramFilterDO
    {
        public int ReportProgramFilterID { get; set; }
    }

    public class ReportProgramFilter : ReportProgramFilterDO
    {
    }

    [Serializable]
    public class SCEventTypeXREFDO
    {
        public int SCEventTypeXREFID { get; set; }
    }

    public class SCEventTypeXREF : SCEventTypeXREFDO
    {
    }

    [Serializable]
    public class SearchClientDO
    {
        public int SearchClientID { get; set; }
    }

    public class SearchClient : SearchClientDO
    {
    }

    [Serializable]
    public class ServiceFeeXREFDO
    {
        public int ServiceFeeXREFID { get; set; }
    }

    public class ServiceFeeXREF : ServiceFeeXREFDO
    {
    }

    [Serializable]
    public class ServiceLanguageDO
    {
        public int ServiceLanguageID { get; set; }
    }

    public class ServiceLanguage : ServiceLanguageDO
    {
    }

    [Serializable]
    public class SiteMenuDO
    {
        public int SiteMenuID { get; set; }
    }

    public class SiteMenu : SiteMenuDO
    {
    }

    [Serializable]
    public class SystemMessageTypeDO
    {
        public int SystemMessageTypeID { get; set; }
    }

    public class SystemMessageType : SystemMessageTypeDO
    {
    }

    [Serializable]
    public class TaskDO
    {
        public int TaskID { get; set; }
    }

    /// <summary>
    /// Task shares its name with System.Threading.Tasks.Task, so a file that imports both
    /// namespaces must qualify one of them.
    /// </summary>
    public class Task : TaskDO
    {
    }

    [Serializable]
    public class TennesseeReportDO
    {
        public int TennesseeReportID { get; set; }
    }

    public class TennesseeReport : TennesseeReportDO
    {
    }

    [Serializable]
    public class UnitShipDO
    {
        public int UnitShipID { get; set; }
    }

    public class UnitShip : UnitShipDO
    {
    }

    [Serializable]
    public class UnitStatuDO
    {
        /// <summary>
        /// Key spelled UnitStatusID, though the class name ends in Statu.
        /// </summary>
        public int UnitStatusID { get; set; }
    }

    public class UnitStatu : UnitStatuDO
    {
    }

    [Serializable]
    public class UserDocumentDO
    {
        public int UserDocumentID { get; set; }
    }

    public class UserDocument : UserDocumentDO
    {
    }

    [Serializable]
    public class uvw_ClientVehicleSearchDO
    {
        public int uvw_ClientVehicleSearchID { get; set; }
    }

    public class uvw_ClientVehicleSearch : uvw_ClientVehicleSearchDO
    {
    }

    [Serializable]
    public class VehicleAuditDO
    {
        public int VehicleAuditID { get; set; }
    }

    public class VehicleAudit : VehicleAuditDO
    {
    }

    [Serializable]
    public class WAReportDO
    {
        public int WAReportID { get; set; }
    }

    public class WAReport : WAReportDO
    {
    }

    [Serializable]
    public class WebServiceCallLogDO
    {
        public int WebServiceCallLogID { get; set; }
    }

    public class WebServiceCallLog : WebServiceCallLogDO
    {
    }

    [Serializable]
    public class WebUserTypeSecurityGroupAssignXrefDO
    {
        public int WebUserTypeSecurityGroupAssignXrefID { get; set; }
    }

    public class WebUserTypeSecurityGroupAssignXref : WebUserTypeSecurityGroupAssignXrefDO
    {
    }
}
