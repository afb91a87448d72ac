/*
 * Keeps the back end's static lists as JSON files so the client can read them offline. Download
 * asks IID_GetStaticDataLocation for one group and writes the reply to that group's file.
 * UpdateStaticData runs this for every group except the snapshots, at most once per static
 * interval unless forced, then stamps the location's settings and raises StaticUpdateComplete or
 * StaticUpdateFailed. The Get methods read a file back through ReadLocation, and a missing file
 * gives an empty list. The text helpers look up descriptions in those lists.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusClientData {
    /// <summary>The groups of static data the back end hands out (IID_GetStaticDataLocation) and the client keeps offline.</summary>
    public enum StaticDataGroup {
        /// <summary>
        /// Each number is sent to the web service as the group, and each name becomes the file name
        /// (eGroup + ".json"), so renaming a member orphans its file and renumbering one changes
        /// what the back end is asked for.
        /// </summary>
        OfflineReports = 1, Firmware = 2, Location = 3, Jurisdiction = 4, FeeList = 5, ServiceFeeList = 6, InvoiceTax = 7,
        PaymentType = 8, AdjustmentType = 9, AdministrativeFee = 10, OptionSettings = 11, EventLogServiceXref = 12,
        VehicleMake = 13, NameSuffix = 14, State = 15, Country = 16, Region = 17, EngineRunType = 18, Sex = 19,
        FeeGroupType = 20, ProgramType = 21, ProgramTypeDefault = 22, DateUnit = 23, Promo = 24, HearAbout = 25,
        Language = 26, MonitorDiscount = 27, PreferredContact = 28, StateOption = 29, StateProgram = 30, FeeGroup = 31,
        JurisdictionOption = 32, Install = 33, BayNormalHour = 34, BayClosing = 35, ReplacementCode = 36,
        SystemMessageOffline = 37, ClientMonitorOffline = 38, MonitorOffline = 39, Reports = 40, EventLogCode = 41,
        Units = 42, InvoicePrompt = 43, SolutionManufacturer = 44, ClientOption = 45, RegionRule = 46,
        Snapshot = 47, AppointmentSnapshot = 48,
    }

    /// <summary>
    /// The static lists the client works with offline: downloaded per group from the back end into the
    /// offline folder (per location where the group is a location's), and read back from there.
    /// </summary>
    public class cDataStatic {
        /// <summary>
        /// Both events are raised by UpdateStaticData on the thread that ran it, so a handler on a
        /// form may need to marshal back to the UI thread.
        /// </summary>
        public delegate void StaticUpdateEventHandler();
        public event StaticUpdateEventHandler StaticUpdateComplete;
        public event StaticUpdateEventHandler StaticUpdateFailed;

        /// <summary>The groups kept once for all locations; the rest are kept per location.</summary>
        private static readonly StaticDataGroup[] k_GlobalGroups = {
            StaticDataGroup.PaymentType, StaticDataGroup.AdjustmentType, StaticDataGroup.AdministrativeFee, StaticDataGroup.EventLogServiceXref,
            StaticDataGroup.VehicleMake, StaticDataGroup.NameSuffix, StaticDataGroup.State, StaticDataGroup.Country, StaticDataGroup.Region,
            StaticDataGroup.EngineRunType, StaticDataGroup.Sex, StaticDataGroup.FeeGroupType, StaticDataGroup.ProgramType,
            StaticDataGroup.ProgramTypeDefault, StaticDataGroup.DateUnit, StaticDataGroup.HearAbout, StaticDataGroup.Language,
            StaticDataGroup.MonitorDiscount, StaticDataGroup.PreferredContact, StaticDataGroup.StateOption, StaticDataGroup.StateProgram,
            StaticDataGroup.ReplacementCode, StaticDataGroup.EventLogCode, StaticDataGroup.SolutionManufacturer, StaticDataGroup.RegionRule,
        };

        /// <summary>Snapshots are cDataLocation's; reports and firmware files come through the file download list.</summary>
        private static readonly StaticDataGroup[] k_NotStatic = { StaticDataGroup.Snapshot, StaticDataGroup.AppointmentSnapshot };

        /// <summary>
        /// Set from a cast in the constructor, so any other IClientData implementation makes the
        /// constructor throw InvalidCastException.
        /// </summary>
        private readonly cClientData m_oClientData;

        public cDataStatic(IClientData oClientData) {
            m_oClientData = (cClientData)oClientData;
        }

        #region Download

        /// <summary>Downloads every group of the location (and the global ones); without bForce only when the static interval has passed.</summary>
        public void UpdateStaticData(LocationID iLocationID, bool bForce) {
            // One failing group ends the loop: groups written before it keep their new files,
            // LastStaticUpdateDT stays old so the next unforced call tries again, and
            // StaticUpdateFailed is raised.
            try {
                cSettingsLocation oSettings = m_oClientData.GetSettingsLocation(iLocationID);
                // With an interval of 60 and a last update 45 minutes ago, 45 < 60 returns here
                // without raising either event.
                if (!bForce && (DateTime.Now - oSettings.LastStaticUpdateDT).TotalMinutes < m_oClientData.SettingsGeneral.StaticInterval) return;
                // Enum.GetValues gives the groups in value order, so Location and Jurisdiction are
                // fetched too, and the global groups are fetched again for every location updated.
                foreach (StaticDataGroup eGroup in Enum.GetValues(typeof(StaticDataGroup)).Cast<StaticDataGroup>().Except(k_NotStatic))
                    Download(eGroup, iLocationID);
                // Read again: the snapshot update (on another thread) may have saved its LastSyncDT meanwhile.
                oSettings = m_oClientData.GetSettingsLocation(iLocationID);
                // Stamped only after every download succeeded.
                oSettings.LastStaticUpdateDT = DateTime.Now;
                oSettings.SaveSettingsLoc();
                StaticUpdateComplete?.Invoke();
            } catch (Exception ex) {
                m_oClientData.LogException(ex, true);
                StaticUpdateFailed?.Invoke();
            }
        }

        /// <summary>A forced update of the current location (run on a thread by the main form).</summary>
        public void UpdateStaticDataCur() {
            // Called with a forced update, so the static interval check is skipped.
            UpdateStaticData(m_oClientData.GetLocationIDCur(), true);
        }

        /// <summary>Updates the location when any of its groups has no data on disk yet.</summary>
        public void UpdateStaticDataRowCheck(LocationID iLocationID) {
            // Checks only that each group's file exists; a file holding an empty list counts as
            // present. One missing file triggers a forced download of every group.
            if (Enum.GetValues(typeof(StaticDataGroup)).Cast<StaticDataGroup>().Except(k_NotStatic).Any(x => !File.Exists(GroupFile(x, iLocationID))))
                UpdateStaticData(iLocationID, true);
        }

        /// <summary>The location's own record and jurisdiction, and its unified repository.</summary>
        public void UpdateLocation(LocationID iLocationID) {
            // Fetches just these two groups and leaves LastStaticUpdateDT as it is.
            Download(StaticDataGroup.Location, iLocationID);
            Download(StaticDataGroup.Jurisdiction, iLocationID);
            GalvoNia.WebCall.Run(() => UnifiedLocalRepository.UnifiedLocalRepositoryManager.LoadLocation((int)iLocationID));
        }

        /// <summary>The unified repository's base data and the login's jurisdiction's firmware revisions.</summary>
        public void UpdateUnifiedBase() {
            GalvoNia.WebCall.Run(() => UnifiedLocalRepository.UnifiedLocalRepositoryManager.LoadBase());
            GalvoNia.WebCall.Run(() => UnifiedLocalRepository.UnifiedLocalRepositoryManager.LoadOfflineRepositoryData((int)m_oClientData.GetJurisdictionID()));
        }

        internal void Download(StaticDataGroup eGroup, LocationID iLocationID) {
            // The login's jurisdiction is sent for every group, including the per-location ones.
            // The reply is written unparsed, so text that is not valid JSON shows up later as an
            // exception in ReadLocation.
            string sJSON = m_oClientData.LSWebService.IID_GetStaticDataLocation(m_oClientData.DataWebSession, (int)eGroup, (int)iLocationID, (int)m_oClientData.GetJurisdictionID());
            File.WriteAllText(GroupFile(eGroup, iLocationID), sJSON);
        }

        /// <summary>
        /// Global groups ignore iLocationID. Country goes to Country.json under the offline path
        /// for "static\", while FeeList for a location goes to FeeList.json under that location's
        /// ID string plus "\static\".
        /// </summary>
        private string GroupFile(StaticDataGroup eGroup, LocationID iLocationID) {
            return k_GlobalGroups.Contains(eGroup)
                ? Path.Combine(m_oClientData.GetOfflinePath("static\\"), eGroup + ".json")
                : Path.Combine(m_oClientData.GetOfflinePath(cClientData.GetLocationIDStr(iLocationID) + "\\static\\"), eGroup + ".json");
        }

        /// <summary>
        /// Passes LocationID.UNUSED, which only suits the global groups; a per-location group read
        /// this way looks in the UNUSED location's folder.
        /// </summary>
        internal List<T> Read<T>(StaticDataGroup eGroup) {
            return ReadLocation<T>(LocationID.UNUSED, eGroup);
        }

        /// <summary>
        /// A missing file, or a file holding JSON null, gives an empty list, while malformed JSON
        /// throws. Null properties in the file are skipped, so those fields keep their type's
        /// defaults.
        /// </summary>
        internal List<T> ReadLocation<T>(LocationID iLocationID, StaticDataGroup eGroup) {
            string sFile = GroupFile(eGroup, iLocationID);
            return File.Exists(sFile) ? JsonConvert.DeserializeObject<List<T>>(File.ReadAllText(sFile), new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore }) ?? new List<T>() : new List<T>();
        }

        #endregion

        #region Location lists

        public List<cFeeListLocClientDR> GetFeeList(LocationID iLocationID) { return ReadLocation<cFeeListLocClientDR>(iLocationID, StaticDataGroup.FeeList); }
        public List<cServiceFeeListLocationDR> GetServiceFeeList(LocationID iLocationID) { return ReadLocation<cServiceFeeListLocationDR>(iLocationID, StaticDataGroup.ServiceFeeList); }
        public List<cInvoiceTaxDR> GetInvoiceTaxList(LocationID iLocationID) { return ReadLocation<cInvoiceTaxDR>(iLocationID, StaticDataGroup.InvoiceTax); }
        public List<OptionSetting> GetOptionSettingsForLocation(LocationID iLocationID) { return ReadLocation<OptionSetting>(iLocationID, StaticDataGroup.OptionSettings); }
        public List<cUnit_ListDR> GetUnitsByLocation(LocationID iLocationID) { return ReadLocation<cUnit_ListDR>(iLocationID, StaticDataGroup.Units); }
        public List<cFirmwareRevisionXREF_OfflineListDR> GetFirmwareRevisionXrefList(LocationID iLocationID) { return ReadLocation<cFirmwareRevisionXREF_OfflineListDR>(iLocationID, StaticDataGroup.Firmware); }
        public List<cBayNormalHourDR> GetBayNormalHourList(LocationID iLocationID) { return ReadLocation<cBayNormalHourDR>(iLocationID, StaticDataGroup.BayNormalHour); }
        public List<BayClosingDO> GetBayClosingList(LocationID iLocationID) { return ReadLocation<BayClosingDO>(iLocationID, StaticDataGroup.BayClosing); }
        public List<cInvoicePromptRecord> GetInvoicePromptList(LocationID iLocationID) { return ReadLocation<cInvoicePromptRecord>(iLocationID, StaticDataGroup.InvoicePrompt); }
        public List<cTupleID> GetPromoList(LocationID iLocationID) { return ReadLocation<cTupleID>(iLocationID, StaticDataGroup.Promo); }
        public List<cFeeGroupDR> GetFeeGroupListByLocation(LocationID iLocationID) { return ReadLocation<cFeeGroupDR>(iLocationID, StaticDataGroup.FeeGroup); }
        public List<cJurisdictionOptionDR> GetJurisdictionOptionList(LocationID iLocationID) { return ReadLocation<cJurisdictionOptionDR>(iLocationID, StaticDataGroup.JurisdictionOption); }
        public List<cInstallDR> GetInstallList(LocationID iLocationID) { return ReadLocation<cInstallDR>(iLocationID, StaticDataGroup.Install); }
        public List<cSystemMessageOfflineListDR> GetSystemMessageOfflineList(LocationID iLocationID) { return ReadLocation<cSystemMessageOfflineListDR>(iLocationID, StaticDataGroup.SystemMessageOffline); }
        public List<cClientMonitor_OfflineDR> GetClientMonitorOfflineList(LocationID iLocationID) { return ReadLocation<cClientMonitor_OfflineDR>(iLocationID, StaticDataGroup.ClientMonitorOffline); }
        public List<cTupleID> GetMonitorOfflineList(LocationID iLocationID) { return ReadLocation<cTupleID>(iLocationID, StaticDataGroup.MonitorOffline); }
        public List<cReportXREF_OfflineListDR> GetReportXREFOfflineList(LocationID iLocationID) { return ReadLocation<cReportXREF_OfflineListDR>(iLocationID, StaticDataGroup.OfflineReports); }
        public List<cReport_OfflineListDR> GetReportsByLocation(LocationID iLocationID) { return ReadLocation<cReport_OfflineListDR>(iLocationID, StaticDataGroup.Reports); }

        /// <summary>The option setting of that ID among the location's; an empty one (no grace periods) when there is none.</summary>
        public OptionSetting LoadLocalOptionSetting(int iOptionSettingID, LocationID iLocationID) {
            // Reads and parses the whole file on every call.
            return GetOptionSettingsForLocation(iLocationID).FirstOrDefault(x => x.OptionSettingID == iOptionSettingID) ?? new OptionSetting();
        }

        /// <summary>Marks an offline system message as seen, so it is not shown again.</summary>
        public void SetSystemMessageOfflineConfirmed(int iSystemMessageID) {
            // Only the current location's list is changed.
            LocationID iLocationID = m_oClientData.GetLocationIDCur();
            List<cSystemMessageOfflineListDR> colList = GetSystemMessageOfflineList(iLocationID);
            // The file is rewritten without that message. The next download of
            // SystemMessageOffline overwrites the file, so the message returns if the back end
            // still sends it.
            File.WriteAllText(GroupFile(StaticDataGroup.SystemMessageOffline, iLocationID), JsonConvert.SerializeObject(colList.Where(x => x.SystemMessageID != iSystemMessageID).ToList()));
        }

        #endregion

        #region Global lists

        public List<cPaymentTypeListDR> GetPaymentTypeList() { return Read<cPaymentTypeListDR>(StaticDataGroup.PaymentType); }
        public List<AdjustmentTypeDO> GetAdjustmentTypeList() { return Read<AdjustmentTypeDO>(StaticDataGroup.AdjustmentType); }
        public List<AdministrativeFeeDO> GetAdministrativeFeeList() { return Read<AdministrativeFeeDO>(StaticDataGroup.AdministrativeFee); }
        public List<cTupleID> GetVehicleMakeList() { return Read<cTupleID>(StaticDataGroup.VehicleMake); }
        public List<cTupleID> GetNameSuffixList() { return Read<cTupleID>(StaticDataGroup.NameSuffix); }
        public List<CountryDO> GetCountryList() { return Read<CountryDO>(StaticDataGroup.Country); }
        public List<cTupleID> GetEngineRunTypeList() { return Read<cTupleID>(StaticDataGroup.EngineRunType); }
        public List<cTupleString> GetSexListAll() { return Read<cTupleString>(StaticDataGroup.Sex); }
        public List<cTupleID> GetFeeGroupTypes() { return Read<cTupleID>(StaticDataGroup.FeeGroupType); }
        public List<cTupleID> GetProgramTypeList() { return Read<cTupleID>(StaticDataGroup.ProgramType); }
        public List<ProgramTypeDefaultDO> GetProgramTypeDefaultDOs() { return Read<ProgramTypeDefaultDO>(StaticDataGroup.ProgramTypeDefault); }
        public List<cTupleString> GetDateUnitListBasic() { return Read<cTupleString>(StaticDataGroup.DateUnit); }
        public List<cTupleID> GetHearAboutList() { return Read<cTupleID>(StaticDataGroup.HearAbout); }
        public List<LanguageDO> GetLanguageList() { return Read<LanguageDO>(StaticDataGroup.Language); }
        public List<cTupleID> GetMonitorDiscountList() { return Read<cTupleID>(StaticDataGroup.MonitorDiscount); }
        public List<cTupleID> GetPreferredContactList() { return Read<cTupleID>(StaticDataGroup.PreferredContact); }
        public List<cStateOptionDR> GetStateOptionList() { return Read<cStateOptionDR>(StaticDataGroup.StateOption); }
        public List<cStateProgramDR> GetStateProgramList() { return Read<cStateProgramDR>(StaticDataGroup.StateProgram); }
        public List<ReplacementCodeDO> GetReplacementCodeList() { return Read<ReplacementCodeDO>(StaticDataGroup.ReplacementCode); }
        public List<EventLogCodeDO> GetEventLogCodeList() { return Read<EventLogCodeDO>(StaticDataGroup.EventLogCode); }

        /// <summary>The regions of the type (US states, offline counties ...).</summary>
        public List<RegionDO> GetRegionOfflineList(RegionTypeID iRegionTypeID) {
            // Each row is read as a JObject so it can be filtered before conversion. A row with no
            // RegionTypeID gives null and never matches.
            return Read<Newtonsoft.Json.Linq.JObject>(StaticDataGroup.Region).Where(x => (int?)x["RegionTypeID"] == (int)iRegionTypeID).Select(x => x.ToObject<RegionDO>()).ToList();
        }

        /// <summary>The states of the country (CountryID.All: of every country).</summary>
        public List<StateDO> GetStateList(CountryID iCountryID) {
            // CountryID.All skips the filter and returns every state in the file.
            return Read<StateDO>(StaticDataGroup.State).Where(x => iCountryID == CountryID.All || x.CountryID == (int)iCountryID).ToList();
        }

        /// <summary>The states of the country, each named with its country.</summary>
        public List<StateDO> GetStateWithCountryList(CountryID iCountryID) {
            // The lists come fresh from the files, so renaming the states below changes only the
            // returned objects.
            List<CountryDO> colCountry = GetCountryList();
            List<StateDO> colState = GetStateList(iCountryID);
            // "Ohio" with a country described as "USA" becomes "Ohio, USA". An unknown country
            // leaves "Ohio, " with nothing after the comma.
            foreach (StateDO oState in colState)
                oState.Name = oState.Name + ", " + colCountry.FirstOrDefault(x => x.CountryID == oState.CountryID)?.Description;
            return colState;
        }

        /// <summary>The event log service a service is logged as; the xref pairs a service (ID) with its event log service (ID2).</summary>
        public EventLogServiceID GetEventLogServiceXREF(ServiceID iServiceID) {
            // The first row whose ID matches is used; no match gives EventLogServiceID.None.
            cTupleID2 oXref = Read<cTupleID2>(StaticDataGroup.EventLogServiceXref).FirstOrDefault(x => x.ID == (int)iServiceID);
            return oXref == null ? EventLogServiceID.None : (EventLogServiceID)oXref.ID2;
        }

        #endregion

        #region Texts

        /// <summary>The name suffix with a leading space ("" when none).</summary>
        public string GetNameSuffixWithSpace(int iNameSuffixID, List<cTupleID> colNameSuffix = null) {
            // Passing colNameSuffix avoids reading the file again on every call in a loop. A
            // suffix "Jr" gives " Jr".
            cTupleID oSuffix = (colNameSuffix ?? GetNameSuffixList()).FirstOrDefault(x => x.ID == iNameSuffixID);
            return oSuffix == null || string.IsNullOrEmpty(oSuffix.Description) ? "" : " " + oSuffix.Description;
        }

        /// <summary>The make's name (the make's ID as callers hold it: a VehicleMakeID or a number); the list is loaded into colVehicleMake when it is empty.</summary>
        public string GetVehicleMakeText(object oVehicleMakeID, ref List<cTupleID> colVehicleMake) {
            // Because the parameter is by ref, a list loaded here goes back to the caller for its
            // next call.
            if (colVehicleMake == null || colVehicleMake.Count == 0) colVehicleMake = GetVehicleMakeList();
            // A null ID becomes 0; an ID that cannot convert to a number throws.
            int iVehicleMakeID = Convert.ToInt32(oVehicleMakeID ?? 0);
            return colVehicleMake.FirstOrDefault(x => x.ID == iVehicleMakeID)?.Description ?? "";
        }

        /// <summary>"year make model", e.g. "2012 Ford Focus".</summary>
        public string GetVehicleText(int iVehYear, VehicleMakeID iVehicleMakeID, string sModel, List<cTupleID> colVehicleMake) {
            // Blank parts are dropped before joining. Year 0, an unknown make and model "Focus"
            // give just "Focus".
            return string.Join(" ", new[] { iVehYear > 0 ? iVehYear.ToString() : "", GetVehicleMakeText(iVehicleMakeID, ref colVehicleMake), sModel }.Where(x => !string.IsNullOrWhiteSpace(x)));
        }

        /// <summary>
        /// Reads the program type file on each call and gives "" for an unknown ID.
        /// </summary>
        public string GetProgramTypeText(ProgramTypeID iProgramTypeID) {
            return GetProgramTypeList().FirstOrDefault(x => x.ID == (int)iProgramTypeID)?.Description ?? "";
        }

        /// <summary>
        /// A null colEventLogCode makes the method read the event log code file, and an unknown
        /// code gives "".
        /// </summary>
        public string GetEventlogCodeText(EventLogCodeID iEventLogCodeID, List<EventLogCodeDO> colEventLogCode) {
            return (colEventLogCode ?? GetEventLogCodeList()).FirstOrDefault(x => x.EventLogCodeID == (int)iEventLogCodeID)?.Description ?? "";
        }

        #endregion
    }
}
