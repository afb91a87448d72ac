/*
 * Reads, builds and saves unit option sets, which are jurisdiction-level or location-level
 * collections of option values stored as text, along with client-level option values. Instance
 * methods share one context created by the constructor, so entities loaded or changed in one call
 * are written only when Save, SaveOptions or UpdateOptionsStatus calls SaveChanges. The static
 * methods open their own contexts. Read paths turn each stored string into a typed value through
 * ConvertValue, which chooses a conversion from the option's declared type and storage unit.
 * GetAllOptionsWithSources layers client, location and jurisdiction values with Merge, keeping the
 * first source that holds a key.
 */
using PlusCommon;
using PlusDomain;
using PlusRepository;
using UnifiedDomain;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

using Location = UnifiedDomain.Location;
using WebUser = UnifiedDomain.WebUser;
using Jurisdiction = UnifiedDomain.Jurisdiction;


namespace UnifiedBusiness
{
    public partial class Options
    {
        /// <summary>
        /// One context per Options instance, shared by every instance method, so changes tracked by
        /// one method are saved by a later SaveChanges call from another.
        /// </summary>
        private UnifiedContext _Context;

        public Options()
        {
            _Context = new UnifiedContext("UnifiedContext");
        }

        public UnifiedContext Context
        {
            get { return _Context; }
        }

        public UnitOptionSetting GetUnitOptionSet(int unitOptionSetId)
        {
            UnitOptionSetting uos = _Context.UnitOptionSettings.Where(s => s.UnitOptionSettingId == unitOptionSetId).SingleOrDefault();

            // A set tied to a location (LocationId > 0) draws options of type 2, and a
            // jurisdiction-level set (LocationId 0) draws options of type 1.
            int optType = uos.LocationId > 0 ? 2 : 1;

            IQueryable<UnitOption> uoptions = _Context.UnitOptions.Where(y => y.UnitOptionTypes.Select(z => z.UnitOptionTypeId).Contains(optType));
            IEnumerable<int> alreadyCreatedUOs = uos.UnitOptionSetting_UnitOption.Select(z => z.UnitOptionId).Distinct();

            // The rows are only filled in when the set holds fewer distinct options than its type
            // defines. For example, with 3 of 5 options present, the 2 missing ones are added.
            if (alreadyCreatedUOs.Count() < uoptions.Count())
            {
                foreach (UnitOption option in uoptions.ToList())
                {
                    if (alreadyCreatedUOs.Contains(option.UnitOptionId) == false)
                    {
                        // Missing options get a row carrying the option's default value. The rows
                        // are added to the loaded set in memory only, and this method saves
                        // nothing.
                        UnitOptionSetting_UnitOption uosUO = new UnitOptionSetting_UnitOption()
                        {
                            UnitOptionId = option.UnitOptionId,
                            UnitOption = option,
                            JurisdictionId = uos.JurisdictionId,//must be here for ef (only one value/type on the unit option)                            
                            Value = option.DefaultValue

                        };
                        uos.UnitOptionSetting_UnitOption.Add(uosUO);
                    }
                }
            }

            return uos;
        }
        /// <summary>
        /// Builds a fully populated dictionary for each requested set. Every option with a usable
        /// default is seeded first, then the set's stored values overwrite the defaults. Ids with
        /// no matching set are simply absent from the result.
        /// </summary>
        public UnitOptionsRepository GetUnitOptionSets(int[] unitOptionSetIds)
        {
            UnitOptionsRepository result = new UnitOptionsRepository();
            List<UnitOption> uoptions = GetAllUnitOptions();

            List<UnitOptionSetting> uos = _Context.UnitOptionSettings.Where(s => unitOptionSetIds.Contains(s.UnitOptionSettingId)).ToList();

            foreach (UnitOptionSetting uosx in uos)
            {
                SortedDictionary<string, object> kv = new SortedDictionary<string, object>();
                //start here so we 'clean up' null values                
                foreach (UnitOption uo in uoptions)
                {
                    // Options whose device name contains "Not Used" are not seeded with defaults.
                    // A stored value for such an option is still added by the loop below, because
                    // that loop does not filter.
                    if (uo.DeviceOptionName.Contains("Not Used"))
                    { continue; }

                    object o = ConvertValue(uo, null);
                    // ConvertValue returns null only when both the value and the default are null,
                    // so options with no default are left out rather than stored as null.
                    if (o == null)
                    {
                        continue;
                    }
                    kv[uo.DeviceOptionName] = o;
                }

                foreach (UnitOptionSetting_UnitOption uou in uosx.UnitOptionSetting_UnitOption)
                {
                    // Stored values replace the seeded defaults under the same device option name.
                    // For example, a default of false becomes true when the set stores "1" for a
                    // Boolean option.
                    kv[uou.UnitOption.DeviceOptionName] = ConvertValue(uou.UnitOption, uou.Value);
                }
                result.UnitOptionSets.Add(new UnitOptionsRepository.UnitOptionSet()
                {
                    UnitOptionSettingId = uosx.UnitOptionSettingId,
                    UnitOptionSettings = kv
                });
            }

            return result;
        }
        /// <summary>
        /// Same layering as GetUnitOptionSets(int[]) for a single set: defaults first, then the
        /// set's stored values on top, keyed and sorted by device option name.
        /// </summary>
        public SortedDictionary<string, object> GetSingleUnifiedOptionSet(int iUnifiedOptionID)
        {
            List<UnitOption> uoptions = GetAllUnitOptions();

            UnitOptionSetting uos = _Context.UnitOptionSettings.Where(s => s.UnitOptionSettingId == iUnifiedOptionID).FirstOrDefault();

            //start here so we 'clean up' null values
            SortedDictionary<string, object> kv = new SortedDictionary<string, object>();
            foreach (UnitOption uo in uoptions)
            {
                if (uo.DeviceOptionName.Contains("Not Used"))
                { continue; }

                object o = ConvertValue(uo, null);
                if (o == null)
                {
                    continue;
                }
                kv[uo.DeviceOptionName] = o;
            }

            foreach (UnitOptionSetting_UnitOption uou in uos.UnitOptionSetting_UnitOption)
            {
                kv[uou.UnitOption.DeviceOptionName] = ConvertValue(uou.UnitOption, uou.Value);
            }

            return kv;
        }

        /// <summary>
        /// The empty set is attached to the shared context, so it is inserted on the next Save.
        /// </summary>
        public UnitOptionSetting NewUnitOptionSet()
        {
            UnitOptionSetting uos = new UnitOptionSetting();
            _Context.UnitOptionSettings.Add(uos);
            return uos;
        }


        public List<UnitOption> CreateNewOptionSet()
        {
            List<UnitOption> uoptions = new List<UnitOption>();



            return uoptions;
        }

        /// <summary>
        /// Builds a new set, not attached to the context, that holds one row for each option of
        /// unitOptionType, with each row at the option's default value. Both ids are external ids
        /// and are mapped to internal ids through the Extended tables.
        /// </summary>
        public UnitOptionSetting CreateNewUnitOptionSet(int unitOptionType, int oldJurID, int oldLocID)
        {
            IQueryable<UnitOption> uoptions = _Context.UnitOptions.Where(y => y.UnitOptionTypes.Select(z => z.UnitOptionTypeId).Contains(unitOptionType));
            UnitOptionSetting uos = new UnitOptionSetting();

            uos.DefaultSetting = false; //default to False, you cannot make a copy the default
            // The jurisdiction lookup compares OrgDatabaseId as text, so oldJurID is converted to
            // a string. The location lookup below compares it as an int.
            uos.JurisdictionId = _Context.JurisdictionExtendeds.Where(x => x.OrgDatabaseId == oldJurID.ToString()).FirstOrDefault().JurisdictionId;
            uos.LocationId = 0;
            // LocationId stays 0 for a jurisdiction-level set. First throws when no location maps
            // to oldLocID.
            if (oldLocID > 0)
            {
                uos.LocationId = _Context.LocationExtendeds.Where(y => y.OrgDatabaseId == oldLocID).First().LocationId;
            }

            

            List<UnitOptionSetting_UnitOption> uosList = new List<UnitOptionSetting_UnitOption>();
            foreach (UnitOption uo in uoptions.ToList())
            {
                UnitOptionSetting_UnitOption uosUO = new UnitOptionSetting_UnitOption()
                {
                    UnitOptionId = uo.UnitOptionId,
                    UnitOption = uo,
                    JurisdictionId = uos.JurisdictionId,//must be here for ef (only one value/type on the unit option)
                    Value = uo.DefaultValue
                };
                uosList.Add(uosUO);
            }
            uos.UnitOptionSetting_UnitOption = uosList;


            return uos;
        }

        /// <summary>
        /// Returns the id of the default set with the lowest id for the jurisdiction, or 0 when the
        /// jurisdiction has no default set.
        /// </summary>
        public int GetDefaultUnitOptionSetJur(string unifiedJurID)
        {

            UnitOptionSetting uos = _Context.UnitOptionSettings.Where(x => x.JurisdictionId == unifiedJurID).OrderBy(x => x.UnitOptionSettingId).Where(x => x.DefaultSetting).FirstOrDefault();

            return uos != null ? uos.UnitOptionSettingId : 0;
        }

        /// <summary>
        /// Both ids are external ids. With oldLocID &gt; 0 only that location's sets are returned.
        /// Otherwise only the jurisdiction-level sets, those with LocationId 0, are returned.
        /// </summary>
        public List<UnitOptionSetting> GetUnitOptionSets(int oldLocID, int oldJurID)
        {
            IQueryable<UnitOptionSetting> unitOptionsSetting =
                _Context.UnitOptionSettings.Where(x => x.Jurisdiction.JurisdictionExtended.OrgDatabaseId == oldJurID.ToString());
            if (oldLocID > 0)
            {
                unitOptionsSetting = unitOptionsSetting.Where(y => y.Location.LocationExtended.OrgDatabaseId == oldLocID);
            }
            else
            {
                unitOptionsSetting = unitOptionsSetting.Where(z => z.LocationId == 0);
            }

            return unitOptionsSetting.ToList();
        }

        /// <summary>
        /// Returns only top-level groups, meaning those with no parent group.
        /// </summary>
        public List<UnitOptionGroup> GetUnitOptionDisplayGroups()
        {
            List<UnitOptionGroup> unitOptionGroups =
                _Context.UnitOptionGroups.Where(g => g.UnitOptionGroupParentId == null).ToList();

            return unitOptionGroups;
        }

        /// <summary>
        /// Returns each group that contains at least one of the given option ids, listed once even
        /// when it matches several ids.
        /// </summary>
        public List<UnitOptionGroup> GetSpecificOptionGroups(List<int> uoIDs)
        {
            IQueryable<UnitOptionGroup> unitOptionGroups =
                _Context.UnitOptionGroup_UnitOption.Where(g=> uoIDs.Contains(g.UnitOptionId)).Select(x=>x.UnitOptionGroup).Distinct();

            return unitOptionGroups.ToList();
        }

        /// <summary>
        /// Returns the set's stored rows whose option belongs to the given group. The list is empty
        /// when the set does not exist or has no rows in that group.
        /// </summary>
        public List<UnitOptionSetting_UnitOption> GetUnitOptionValues(int unitOptionSetId, int unitOptionGroupId)
        {
            List<UnitOptionSetting_UnitOption> unitOptionValues = new List<UnitOptionSetting_UnitOption>();
            UnitOptionSetting uos = _Context.UnitOptionSettings.SingleOrDefault(s => s.UnitOptionSettingId == unitOptionSetId);

            if (uos == null) return unitOptionValues;

            List<UnitOption> groupsUnitOptions = _Context.UnitOptions.Where(unitOption => unitOption.UnitOptionGroup_UnitOption.Any(x => x.UnitOptionGroup.UnitOptionGroupId == unitOptionGroupId)).ToList();

            // limit the uos's uo's to the group
            foreach (UnitOptionSetting_UnitOption uouo in uos.UnitOptionSetting_UnitOption)
            {
                if(groupsUnitOptions.Contains(uouo.UnitOption))
                {
                    unitOptionValues.Add(uouo);
                }
            }

            return unitOptionValues;
        }

        /// <summary>
        /// Joins the display descriptions of the firmware revisions linked to the option. For
        /// example, two revisions "A" and "B" give "A, B", and none gives an empty string.
        /// </summary>
        public string GetUnitOptionFirmware(int unitOptionID)
        {
            IQueryable<string> unitOptionFirmwareVersions = _Context.FirmwareRevision_UnitOption.Where(f => f.UnitOptionId == unitOptionID)
                .Select(x => x.FirmwareRevision.DisplayDescription);

            return string.Join(", ", unitOptionFirmwareVersions.ToList());
        }

        public List<UnitOption> GetAllUnitOptions()
        {
            return _Context.UnitOptions.ToList();
        }

        /// <summary>
        /// Looks up the location by its external id, limited to the Provision company. The result
        /// carries the caller's external id, not the internal LocationId.
        /// </summary>
        public LocationLocalRepository GetLocationLocalRepository(int locationId_Plus)
        {
            Location loc = _Context.Locations.Where(l => l.LocationExtended.OrgDatabaseId == locationId_Plus).Where(l => l.Jurisdiction.CompanyId == (int)Enums.Company.Provision).FirstOrDefault();

            // The default set is read through a second Options instance, which has its own
            // context.
            Options o = new Options();
            int defSetID = o.GetDefaultUnitOptionSetJur(loc.JurisdictionId);
            LocationLocalRepository llr = new LocationLocalRepository()
            {
                LocationId = locationId_Plus,
                LocationName = loc.Name,
                TimeStamp = DateTime.Now,
                TimeZoneAdjust = loc.TimeZoneAdjust,
                DaylightSavingsTime = loc.DaylightSavingsTime,
                DefaultUnitOptionSettingId = defSetID,
                TimeZoneAdjustMinutes = 0,
            };

            return llr;
        }

        /// <summary>
        /// Returns only the values stored for the client, converted and keyed by device option
        /// name. No defaults are filled in for options the client lacks.
        /// </summary>
        public static SortedDictionary<string, object> GetClientOptions(long clientId_Plus)
        {
            using (UnifiedContext uctx = new UnifiedContext("UnifiedContext"))
            {
                SortedDictionary<string, object> kv = new SortedDictionary<string, object>();

                List<Client_UnitOption> co = uctx.Client_UnitOption.Where(x => x.ClientId == clientId_Plus).ToList();
                foreach (Client_UnitOption clientUO in co)
                {
                    kv[clientUO.UnitOption.DeviceOptionName] = ConvertValue(clientUO.UnitOption, clientUO.Value);
                }

                return kv;
            }
        }

        /// <summary>
        /// Turns a stored option string into a typed value. A null value falls back to the option's
        /// DefaultValue, and the method returns null when both are null. A missing UnifiedValueType
        /// gives a marker string instead of a value. Otherwise the trimmed type name, and for some
        /// types the storage unit, select one of the branches below. Parse failures throw.
        /// </summary>
        public static object ConvertValue(UnitOption unitOption, string value)
        {
            if (value == null)
            {
                if (unitOption.DefaultValue == null) { return null; }

                value = unitOption.DefaultValue;
            }

            if (unitOption.UnifiedValueType == null)
            {
                return ("*** Null Type: " + value);
            }

            string type = unitOption.UnifiedValueType.Trim();

            // Only "1" gives true, and any other text, including "true", gives false.
            if (type == typeof(Boolean).FullName)
            {
                if (value == "1") return true;
                else return false;
            }
            else if (type == typeof(UInt32).FullName)
            {
                return uint.Parse(value);
            }
            else if (type == typeof(Double).FullName && unitOption.ValueType.Contains("int") && unitOption.UnitOptionDbStorageUnit == DbStorageDecimal.Mult10.ToString())
            {
                return (double.Parse(value) / 10);
            }
            else if (type == typeof(Double).FullName && unitOption.ValueType.Contains("int") && unitOption.UnitOptionDbStorageUnit == DbStorageDecimal.Mult100.ToString())
            {
                return (double.Parse(value) / 100);
            }
            else if (type == typeof(Double).FullName && unitOption.ValueType.Contains("int") && unitOption.UnitOptionDbStorageUnit == DbStorageDecimal.Mult1000.ToString())
            {
                return (double.Parse(value) / 1000);
            }
            else if (type == typeof(TimeSpan).FullName && unitOption.UnitOptionDbStorageUnit == DbStorageTime.DateTime1900Rule.ToString())
            {
                return (DateTime.Parse(value).TimeOfDay);
            }
            else if (type == typeof(TimeSpan).FullName && unitOption.UnitOptionDbStorageUnit == DbStorageTime.Days.ToString())
            {
                int days = int.Parse(value);
                return new TimeSpan(days, 0, 0, 0);
            }
            else if (type == typeof(TimeSpan).FullName && unitOption.UnitOptionDbStorageUnit == DbStorageTime.Hours.ToString())
            {
                int hours = int.Parse(value);
                return new TimeSpan(hours, 0, 0);
            }
            else if (type == typeof(TimeSpan).FullName && unitOption.UnitOptionDbStorageUnit == DbStorageTime.Minutes.ToString())
            {
                int minutes = int.Parse(value);
                return new TimeSpan(0, minutes, 0);
            }
            else if (type == typeof(TimeSpan).FullName && unitOption.UnitOptionDbStorageUnit == DbStorageTime.Seconds.ToString())
            {
                int seconds = int.Parse(value);
                return new TimeSpan(0, 0, seconds);
            }
            else if (type == typeof(TimeSpan).FullName && unitOption.UnitOptionDbStorageUnit == DbStorageTime.Ticks.ToString())
            {
                long ticks = long.Parse(value);
                return new TimeSpan(ticks);
            }
            else if (type == typeof(TimeSpan).FullName && unitOption.UnitOptionDbStorageUnit == null)
            {
                return ("*** TimeSpan - Null UnitOptionDbStorageUnit: " + value);
            }
            else if (type == "PlusDomain.HumID") //Name
            {
                return (HumID)int.Parse(value);
            }
            else if (type == "PlusDomain.Fc250HumID") //Name
            {
                return (Fc250HumID)int.Parse(value);
            }
            else if (type == "PlusDomain.OptionOnOffFailID") //Name
            {
                return (OptionOnOffFailID)int.Parse(value);
            }
            else if (type == "PlusDomain.EngineRunTypeID") //Name
            {
                return (EngineRunTypeID)int.Parse(value);
            }
            else if (type == "PlusDomain.HornSettingID") //Name
            {
                return (HornSettingID)int.Parse(value);
            }
            else if (type == "VmsDisplayStyle") //Name
            {
                return (VmsDisplayStyle)byte.Parse(value);
            }
            else if (type == "VmsDistanceUnits") //Name
            {
                return (VmsDistanceUnits)byte.Parse(value);
            }
            else if (type == "VmsInputSwitch1Function") //Name
            {
                return (VmsInputSwitch1Function)byte.Parse(value);
            }
            else if (type == "VmsInputSwitch2Function") //Name
            {
                return (VmsInputSwitch2Function)byte.Parse(value);
            }
            else if (type == "VmsInputSwitchPolarity") //Name
            {
                return (VmsInputSwitchPolarity)byte.Parse(value);
            }
            else if (type == "VmsLimitState(byte)") //Name
            {
                return (VmsLimitState)byte.Parse(value);
            }
            else if (type == "VmsSpeedUnits") //Name
            {
                return (VmsSpeedUnits)byte.Parse(value);
            }
            else if (type == "VmsVehicleClass(byte)") //Name
            {
                return (VmsVehicleClass)byte.Parse(value);
            }
            else if (type == "Enum TBD")
            {
                return int.Parse(value);
            }
            else
            {
                object obj;

                Type t = System.Type.GetType(type);
                TypeConverter tc = TypeDescriptor.GetConverter(t);

                obj = tc.ConvertFrom(value);

                return obj;
            }
        }





        /// <summary>
        /// ConvertValue matches these members by name against UnitOptionDbStorageUnit, so the
        /// stored text must equal a member name exactly, such as "Mult10".
        /// </summary>
        private enum DbStorageDecimal
        {
            Unknown = 0,
            Mult10,
            Mult100,
            Mult1000,
            Div10,
            Div100,
            Div1000,


        }

        /// <summary>
        /// Matched by member name against UnitOptionDbStorageUnit in the TimeSpan branches of
        /// ConvertValue.
        /// </summary>
        private enum DbStorageTime
        {
            Unknown = 0,
            DateTime1900Rule,
            Days,
            Hours,
            Minutes,
            Seconds,
            Ticks,
        }

        /// <summary>
        /// Returns a new dictionary where primary's entries win and secondary only adds keys that
        /// primary lacks. Neither input is changed. For example, primary {a:1} and secondary {a:2,
        /// b:3} give {a:1, b:3}.
        /// </summary>
        private static SortedDictionary<string, object> Merge(SortedDictionary<string, object> primary, SortedDictionary<string, object> secondary)
        {
            // put the items of primary into the result SortedDictionary
            SortedDictionary<string, object> sdResult = new SortedDictionary<string, object>(primary);

            // iterate over every item in the secondary SortedDictionary
            foreach (KeyValuePair<string, object> item in secondary)
            {
                // if the result does not contains the key (and does not override), add it
                if (!sdResult.ContainsKey(item.Key))
                {
                    sdResult.Add(item.Key, item.Value);
                }
            }

            // return the merged SortedDictionary
            return sdResult;
        }
        public void Save()
        {
            _Context.SaveChanges();
        }

        /// <summary>
        /// Creates or updates a set and writes the user's values. uosId selects an existing set,
        /// and the other ids are external ids used when a new set must be built. The method returns
        /// the set's id after SaveChanges.
        /// </summary>
        public int SaveOptions(int uosId, int oldJurID, int oldLocID, int uotID, int webUserID, string unitOptionSetDesc,
            bool isDefault, int ClientTypeID, List<KeyValuePair<int, string>> userInputs)
        {
            try
            {

                UnitOptionSetting uos = _Context.UnitOptionSettings.Where(x => x.UnitOptionSettingId == uosId).FirstOrDefault();

                List<UnitOptionSetting_UnitOption> uouos = _Context.UnitOptionSetting_UnitOption.Where(x => x.UnitOptionSettingId == uosId).ToList();

                WebUserExtended wu = _Context.WebUserExtendeds.Where(w => w.OrgDatabaseId == webUserID).FirstOrDefault();

                int webUserId = 0;
                // The external web user id is mapped to the internal id when a mapping exists.
                // Otherwise the passed value is used as it is.
                if (wu != null)
                    webUserId = wu.WebUserId;
                else
                    webUserId = webUserID;

                if (uos == null)
                {
                    uos = CreateNewUnitOptionSet(uotID, oldJurID, oldLocID);
                    // A new id is taken as the current maximum plus one. For example, a highest
                    // existing id of 41 gives 42.
                    int unitOptionSettingId = _Context.UnitOptionSettings.Max(x => x.UnitOptionSettingId) + 1;
                    uos.UnitOptionSettingId = unitOptionSettingId;

                    uos.AddBy = webUserId;
                    uos.AddDate = DateTime.Now;
                    WebUser webUser = _Context.WebUsers.Where(w => w.WebUserId == uos.AddBy).FirstOrDefault();
                    uos.WebUser = webUser;

                    //NOTE: This should come from a new optionset from CreatenewUnitOptionSet.
                    uouos = uos.UnitOptionSetting_UnitOption.ToList();
                }

                uos.ModifyBy = webUserId;
                uos.ModifyDate = DateTime.Now;
                uos.DefaultSetting = isDefault;
                uos.OptionDescription = unitOptionSetDesc;
                // A ClientTypeID of 0 or less leaves the set's existing client type unchanged.
                if (ClientTypeID > 0)
                {
                    uos.ClientTypeId = ClientTypeID;
                }
                IEnumerable<int> updatedUOs = uouos.Select(dopt => dopt.UnitOptionId).Distinct();
                foreach (KeyValuePair<int, string> kvp in userInputs)
                {
                    // Inputs with a null value are skipped, so the stored value for that option is
                    // kept.
                    if (kvp.Value != null)
                    {
                        if (updatedUOs.Contains(kvp.Key))
                        {
                            UnitOptionSetting_UnitOption uouo =
                                uouos.Where(s => s.UnitOptionId == kvp.Key).FirstOrDefault();
                            uouo.Value = kvp.Value;
                        }
                        else
                        {
                            // An option the set has no row for gets a new row, which is added
                            // directly to the context.
                            UnitOptionSetting_UnitOption uouoNew = new UnitOptionSetting_UnitOption()
                            {
                                UnitOptionId = kvp.Key,
                                UnitOptionSettingId = uos.UnitOptionSettingId,
                                Jurisdiction = uos.Jurisdiction,
                                JurisdictionId = uos.JurisdictionId,
                                Value = kvp.Value
                            };
                            _Context.UnitOptionSetting_UnitOption.Add(uouoNew);
                        }
                    }
                }
                // The built set is added to the context only when uosId is 0 or negative.
                if (!(uosId > 0))
                {
                    _Context.UnitOptionSettings.Add(uos);
                }

                int numberDataAdded = _Context.SaveChanges();

                return uos.UnitOptionSettingId;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Sets the hidden flag and the modifier fields on an existing set, saves, and returns the
        /// set's id. The web user id is mapped the same way as in SaveOptions.
        /// </summary>
        public int UpdateOptionsStatus(int uosId, int webUserID, bool isHidden)
        {
            
            try
            {
                UnitOptionSetting uos = _Context.UnitOptionSettings.Where(x => x.UnitOptionSettingId == uosId).FirstOrDefault();
                uos.Hidden = isHidden;
                WebUserExtended wu = _Context.WebUserExtendeds.Where(w => w.OrgDatabaseId == webUserID).FirstOrDefault();

                int webUserId = 0;
                if (wu != null)
                    webUserId = wu.WebUserId;
                else
                    webUserId = webUserID;

              
                uos.ModifyBy = webUserId;
                uos.ModifyDate = DateTime.Now;

                int numberDataAdded = _Context.SaveChanges();

                return uos.UnitOptionSettingId;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public static void SaveClientOptions(ClientOption clientOption)
        {
        }

        /// <summary>
        /// Finds the option by DeviceOptionName and returns its UnitOptionName, or null when there
        /// is none. SingleOrDefault throws when two options share the name.
        /// </summary>
        public string UnifiedNameToDeviceName(string deviceOptionName)
        {
            UnitOption unitOption = _Context.UnitOptions.Where(uo => uo.DeviceOptionName == deviceOptionName).SingleOrDefault();
            if (unitOption != null) return unitOption.UnitOptionName;
            return null;
        }

        /// <summary>
        /// The reverse lookup: finds the option by UnitOptionName and returns its DeviceOptionName,
        /// or null.
        /// </summary>
        public string DeviceNameToUnifiedName(string unitOptionName)
        {
            UnitOption unitOption = _Context.UnitOptions.Where(uo => uo.UnitOptionName == unitOptionName).SingleOrDefault();
            if (unitOption != null) return unitOption.DeviceOptionName;
            return null;
        }

        /// <summary>
        /// Builds a dictionary of every option holding a sample value. The option's default is used
        /// when it has one, otherwise a fixed sample for its type. Types with no sample convert to
        /// null. Add throws on a repeated device option name.
        /// </summary>
        public static SortedDictionary<string, object> GetAllOptions_TEST()
        {
            UnifiedContext _Context2 = new UnifiedContext("UnifiedContext");
            SortedDictionary<string, object> kv = new SortedDictionary<string, object>();

            List<UnitOption> uos = _Context2.UnitOptions.ToList();
            foreach (UnitOption uo in uos)
            {
                Client_UnitOption yy = new Client_UnitOption();
                yy.UnitOption = uo;

                string type = uo.UnifiedValueType.Trim();

                if (uo.DefaultValue != null)
                {
                    yy.Value = uo.DefaultValue;
                }
                else if (type == typeof(Boolean).FullName)
                {
                    yy.Value = "1";
                }
                else if (type == typeof(Int32).FullName)
                {
                    yy.Value = "101";
                }
                else if (type == typeof(DateTime).FullName)
                {
                    yy.Value = (new DateTime(2015, 10, 15, 09, 30, 00)).ToString();
                }
                else if (type == typeof(TimeSpan).FullName && uo.ValueType.Contains("int"))
                {
                    // This sample is read by ConvertValue according to the storage unit. For
                    // example, "120" under Minutes gives 02:00:00.
                    yy.Value = "120";
                }
                else if (type == typeof(TimeSpan).FullName && uo.UnitOptionDbStorageUnit == DbStorageTime.DateTime1900Rule.ToString())
                {
                    yy.Value = (new TimeSpan(09, 15, 30)).ToString();
                }
                else if (type == typeof(Double).FullName)
                {
                    yy.Value = "101";
                }
                else if (type == "PlusDomain.EngineRunTypeID") //Name
                {
                    yy.Value = "2";
                }
                else if (type == "PlusDomain.OptionOnOffFailID") //Name
                {
                    yy.Value = "3";
                }
                else if (type == "Enum TBD")
                {
                    yy.Value = "3";
                }

                object obj = ConvertValue(yy.UnitOption, yy.Value);

                kv.Add(yy.UnitOption.DeviceOptionName, obj);
            }

            return kv;
        }

        /// <summary>
        /// Pairs a converted option value with the label of the level it came from ("Client",
        /// "Location" or "Jurisdiction").
        /// </summary>
        public class OptionSourcePair
        {
            public object oOption;
            public string sSource;

            public OptionSourcePair(object obj, string source)
            {
                this.oOption = obj;
                this.sSource = source;
            }
        }

        /// <summary>
        /// Resolves one client's effective options at one location, with each value wrapped in an
        /// OptionSourcePair. The result is empty when the location is not found under the Provision
        /// company.
        /// </summary>
        public static SortedDictionary<string, object> GetAllOptionsWithSources(long clientId_Plus, int locationId_Plus)
        {
            UnifiedContext _Context2 = new UnifiedContext("UnifiedContext");
            SortedDictionary<string, object> retval = new SortedDictionary<string, object>();
            Location loc = _Context2.Locations.Where(l => l.LocationExtended.OrgDatabaseId == locationId_Plus).Where(l => l.Jurisdiction.CompanyId == (int)Enums.Company.Provision).FirstOrDefault();
            if (loc == null) return retval;
            Jurisdiction jur = loc.Jurisdiction;


            //Loc > Jur > Client > Defaults for UO
            SortedDictionary<string, object> jurSet = new SortedDictionary<string, object>();
            SortedDictionary<string, object> locSet = new SortedDictionary<string, object>();
            SortedDictionary<string, object> clientSet = new SortedDictionary<string, object>();

            List<Client_UnitOption> ccs = _Context2.Client_UnitOption.Where(x => x.ClientId == clientId_Plus).ToList();
            foreach (Client_UnitOption cc in ccs)
            {
                object obj = ConvertValue(cc.UnitOption, cc.Value);
                clientSet[cc.UnitOption.DeviceOptionName] = new OptionSourcePair(obj, "Client");
            }

            // Jurisdiction values come only from the jurisdiction's default set with LocationId 0.
            UnitOptionSetting uosJ = jur.UnitOptionSettings.Where(set => set.LocationId == 0).Where(set => set.DefaultSetting).FirstOrDefault();
            if (uosJ != null)
            {
                foreach (UnitOptionSetting_UnitOption uouo in uosJ.UnitOptionSetting_UnitOption)
                {
                    object obj = ConvertValue(uouo.UnitOption, uouo.Value);
                    jurSet[uouo.UnitOption.DeviceOptionName] = new OptionSourcePair(obj, "Jurisdiction");
                }
            }

            // Location values come only from the location's default set with LocationId > 0.
            UnitOptionSetting uosL = loc.UnitOptionSettings.Where(set => set.DefaultSetting).Where(set => set.LocationId > 0).FirstOrDefault();
            if (uosL != null)
            {
                foreach (UnitOptionSetting_UnitOption uouo in uosL.UnitOptionSetting_UnitOption)
                {
                    object obj = ConvertValue(uouo.UnitOption, uouo.Value);
                    locSet[uouo.UnitOption.DeviceOptionName] = new OptionSourcePair(obj, "Location");
                }
            }

            // Client entries take precedence over location entries, and both take precedence over
            // jurisdiction entries. For example, a key found only at the location and jurisdiction
            // levels resolves to "Location".
            retval = Merge(clientSet, locSet);
            retval = Merge(retval, jurSet);
            //debug logging
            List<string> paths = new List<string>();
            foreach (KeyValuePair<string, object> kvp in retval)
            {
                paths.Add(kvp.Key + "|" + ((OptionSourcePair)kvp.Value).oOption?.ToString() + " | " + ((OptionSourcePair)kvp.Value).sSource);
            }

            return retval;
        }
    }
}
