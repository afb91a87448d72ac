/*
 * Fetches unit option sets from the web service and either returns them directly or stores them,
 * re-serialized and encrypted, as UnifiedOptions.json in the local root folder. Later lookups open
 * that file through UnifiedLocalRepositoryManager.OpenRepository, so LoadOptionsRepository must
 * have run before they can find anything. GetAllOptions falls back to a location's default set,
 * which is read from that location's own file. Each method returns null, false, 0 or an empty list
 * when the root folder is unset.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using UnitOptionsRepository = UnifiedBusiness.Options.UnitOptionsRepository;
using UnifiedLocalRepositoryWebService;

namespace UnifiedLocalRepository
{
    public class Options
    {
        /// <summary>
        /// Holds only a file name. It is combined with the root folder on write and passed as-is to
        /// OpenRepository, which combines it the same way.
        /// </summary>
        static string k_OptionsPath = "UnifiedOptions.json";

        #region Export

        /// <summary>
        /// Get options repository directly from database, avoids lack of local setup
        /// </summary>
        /// <param name="unitOptionSetIds"></param>
        /// <returns></returns>
        public static UnitOptionsRepository GetOptionsDirect(int[] unitOptionSetIds)
        {
            // The root folder is checked even though nothing is written locally here, so an unset
            // folder blocks the direct fetch too.
            if (UnifiedLocalRepositoryManager.UnifiedLocalRepositoryRootFolder == null)
                return null;

            var svc = new UnifiedLocalRepositoryWebService_ServiceReference.UnifiedLocalRepositoryWebServiceClient();
            svc.Endpoint.Address = new System.ServiceModel.EndpointAddress(UnifiedLocalRepositoryManager.UnifiedLocalRepositoryWebService);

            UnitOptionsRepository or;
            try
            {
                or = JsonConvert.DeserializeObject<UnitOptionsRepository>(svc.LoadOptionsRepository(unitOptionSetIds));
            }
            catch (Exception)
            {
                // A failed call and a malformed JSON reply both end here as null, and the
                // exception is discarded.
                return null;
            }

            return or;
        }

        /// <summary>
        /// Load options into the options file.
        /// </summary>
        /// <param name="unitOptionSetIds"></param>
        /// <returns></returns>
        public static bool LoadOptionsRepository(int[] unitOptionSetIds)
        {
            if (UnifiedLocalRepositoryManager.UnifiedLocalRepositoryRootFolder == null) return false;

            var svc = new UnifiedLocalRepositoryWebService_ServiceReference.UnifiedLocalRepositoryWebServiceClient();
            svc.Endpoint.Address = new System.ServiceModel.EndpointAddress(UnifiedLocalRepositoryManager.UnifiedLocalRepositoryWebService);

            UnitOptionsRepository or;
            try
            {
                or = JsonConvert.DeserializeObject<UnitOptionsRepository>(svc.LoadOptionsRepository(unitOptionSetIds));
            }
            catch
            {
                return false;
            }

            // The reply is round-tripped through UnitOptionsRepository before encrypting, so the
            // file holds indented JSON of what that type deserializes.
            string encryptedoptions = PlusCommon.cCrypt.Encrypt(
                JsonConvert.SerializeObject(
                    or, Formatting.Indented));

            // Overwrites any earlier options file. Errors from the write are not caught and reach
            // the caller.
            System.IO.File.WriteAllText(
                System.IO.Path.Combine(UnifiedLocalRepositoryManager.UnifiedLocalRepositoryRootFolder, k_OptionsPath), encryptedoptions);

            return true;
        }

        #endregion

        #region Use

        /// <summary>
        /// Get options for a specific option Id
        /// </summary>
        /// <param name="unifiedOptionId"></param>
        /// <returns></returns>
        public static SortedDictionary<string, object> GetAllOptions(int unifiedOptionId, int locationId_Plus)
        {
            var or = UnifiedLocalRepositoryManager.OpenRepository<UnitOptionsRepository>(k_OptionsPath);

            if (or == null)
                return null;

            // Matches on UnitOptionSettingId. For example, if id 7 is absent but location 3's
            // default is 5, the result is set 5's settings; if 5 is absent too, the result is
            // null.
            var unitOptionSet = or.UnitOptionSets.FirstOrDefault(o => o.UnitOptionSettingId == unifiedOptionId);

            if (unitOptionSet != null)
                return unitOptionSet.UnitOptionSettings;

            // If option not in repo, fall back to location default
            unifiedOptionId = GetDefaultUnifiedOptionId(locationId_Plus);
            unitOptionSet = or.UnitOptionSets.FirstOrDefault(o => o.UnitOptionSettingId == unifiedOptionId);

            if (unitOptionSet != null)
                return unitOptionSet.UnitOptionSettings;

            // Return null so that a fallback to original unit options occurs.
            return null;
        }


        /// <summary>
        /// The defaults are stored in the location file
        /// </summary>
        /// <param name="locationId_Plus"></param>
        /// <returns></returns>
        public static int GetDefaultUnifiedOptionId(int locationId_Plus)
        {
            // A missing or unreadable location file fails the pattern match and yields 0, which
            // GetAllOptions then looks up as an ordinary id.
            if (
                UnifiedLocalRepositoryManager
                .OpenRepository<LocationLocalRepository>(string.Format(UnifiedLocalRepositoryManager.k_LocationPath, locationId_Plus)) is LocationLocalRepository lr)
                return lr.DefaultUnitOptionSettingId;

            return 0;
        }

        public static List<int> GetLoadedUnifiedOptionIds()
        {
            // Lists ids in file order, duplicates included.
            if (
                UnifiedLocalRepositoryManager.OpenRepository<UnitOptionsRepository>(k_OptionsPath) is UnitOptionsRepository or)
                return or.UnitOptionSets.Select(uos => uos.UnitOptionSettingId).ToList();

            return new List<int>();
        }

        #endregion
    }
}
