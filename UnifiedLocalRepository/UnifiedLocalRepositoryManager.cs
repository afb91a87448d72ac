/*
 * Keeps encrypted JSON copies of server data in a local root folder and reads them back. Each Load
 * method calls the web service at UnifiedLocalRepositoryWebService and deserializes the reply into
 * its repository type. It then re-serializes the result indented, encrypts it and overwrites one
 * file: the base repository, a per-location file or the firmware revisions. Readers such as
 * LastUpdateDate and the jurisdiction lookups go through OpenRepository, which yields null when
 * the root folder is unset or the file can't be read or parsed. The root folder must be set before
 * any read, and both properties before any load.
 */
using Newtonsoft.Json;
using System;
using System.Linq;
using System.Text;
using static UnifiedBusiness.FirmwareRevision;
using static UnifiedBusiness.OfflineJurisdiction;
using UnifiedLocalRepositoryWebService;

namespace UnifiedLocalRepository
{
    public class UnifiedLocalRepositoryManager
    {
        public static string k_sWebServicePath = "PlusMVC/UnifiedLocalRepositoryWebService.svc";
        internal static string k_FirmwareRevisionPath = "FirmwareRevisions.json";
        internal static string k_BasePath = "UnifiedBaseLocalRepository.json";
        /// <summary>
        /// A format pattern filled with the location id, so location 12 gives PlusLocation12.json.
        /// </summary>
        internal static string k_LocationPath = "PlusLocation{0}.json";

        #region Properties

        /// <summary>
        /// Null makes every reader here return null and every Load method here return false;
        /// LoadLocation returns before calling the service.
        /// </summary>
        public static string UnifiedLocalRepositoryRootFolder { get; set; }

        /// <summary>
        /// Converted to an EndpointAddress on each load, so it must hold an absolute address.
        /// </summary>
        public static string UnifiedLocalRepositoryWebService { get; set; }

        #endregion

        #region Update Soruce Handling

        public static DateTime? LastBaseUpdateDate()
        {
            var blr = OpenRepository<UnifiedBaseLocalRepository>(k_BasePath);
            // A missing or unreadable base file gives null, the same as an unset root folder.
            if (blr == null)
                return null;

            return blr.TimeStamp;
        }

        public static DateTime? LastUpdateDate(int locationId_Plus)
        {
            var llr = OpenRepository<LocationLocalRepository>(string.Format(k_LocationPath, locationId_Plus));
            if (llr == null)
                return null;

            return llr.TimeStamp;
        }

        /// <summary>
        /// On failure the ref argument is left exactly as passed in, so callers should test the
        /// return value rather than the argument.
        /// </summary>
        public static bool GetFirmwareRevisionsFromRepository(ref FirmwareRevisionRepository oFirmwareRevisionRepository)
        {
            var vo = OpenRepository<FirmwareRevisionRepository>(k_FirmwareRevisionPath);
            if (vo != null)
            {
                oFirmwareRevisionRepository = vo;
                return true;
            }

            return false;
        }

        public static bool LoadLocation(int locationId_Plus)
        {
            if (UnifiedLocalRepositoryRootFolder == null) return false;

            try
            {
                var log = System.IO.Path.Combine(UnifiedLocalRepositoryRootFolder, "debugLoc.txt");

                StringBuilder sw = new StringBuilder();

                var svc = new UnifiedLocalRepositoryWebService_ServiceReference.UnifiedLocalRepositoryWebServiceClient();
                svc.Endpoint.Address = new System.ServiceModel.EndpointAddress(UnifiedLocalRepositoryWebService);

                sw.AppendLine($"Location - calling endpoint {svc.Endpoint.Address?.ToString()}");

                LocationLocalRepository lr;
                try
                {
                    sw.AppendLine($"Getting location data for location {locationId_Plus}");
                    // The id is sent as its decimal string, matching the service operation's
                    // string parameter.
                    var result = svc.LocationLocalRepository(locationId_Plus.ToString());
                    sw.AppendLine($"Got Response - {result}");

                    lr = JsonConvert.DeserializeObject<LocationLocalRepository>(result);
                }
                catch (Exception ex)
                {
                    sw.AppendLine($"Caught Exception {ex.Message}");
                    // Service or JSON failures return false before any file is touched, so an
                    // existing location file stays as it was.
                    return false;
                }

                sw.AppendLine("Formatting json");
                string encryptedFw = PlusCommon.cCrypt.Encrypt(JsonConvert.SerializeObject(lr, Formatting.Indented));

                var filePath = System.IO.Path.Combine(UnifiedLocalRepositoryRootFolder, string.Format(k_LocationPath, locationId_Plus));

                sw.AppendLine($"Writing to file {filePath}");

                // Replaces the whole location file. An I/O error here is caught by the outer
                // handler and also returns false.
                System.IO.File.WriteAllText(filePath, encryptedFw);

                sw.AppendLine("Done.");

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Unlike LoadLocation, this has no root-folder check up front. The service is called
        /// first, and a null folder only fails at Path.Combine, which the outer catch turns into
        /// false.
        /// </summary>
        public static bool LoadBase()
        {
            try
            {
                var svc = new UnifiedLocalRepositoryWebService_ServiceReference.UnifiedLocalRepositoryWebServiceClient();
                svc.Endpoint.Address = new System.ServiceModel.EndpointAddress(UnifiedLocalRepositoryWebService);
                UnifiedBaseLocalRepository or;
                try
                {
                    or = JsonConvert.DeserializeObject<UnifiedBaseLocalRepository>(svc.BaseLocalRepository());
                }
                catch (Exception)
                {
                    return false;
                }

                string encryptedoptions = PlusCommon.cCrypt.Encrypt(JsonConvert.SerializeObject(or, Formatting.Indented));
                System.IO.File.WriteAllText(System.IO.Path.Combine(UnifiedLocalRepositoryRootFolder, k_BasePath), encryptedoptions);

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// One firmware file is shared by all jurisdictions, so loading another JurisdictionID
        /// replaces the previous jurisdiction's revisions.
        /// </summary>
        public static bool LoadOfflineRepositoryData(int JurisdictionID)
        {
            var svc = new UnifiedLocalRepositoryWebService_ServiceReference.UnifiedLocalRepositoryWebServiceClient();
            svc.Endpoint.Address = new System.ServiceModel.EndpointAddress(UnifiedLocalRepositoryWebService);
            try
            {
                FirmwareRevisionRepository frr = JsonConvert.DeserializeObject<FirmwareRevisionRepository>(svc.LoadFirmwareRevisions(JurisdictionID));

                string encryptedFw = PlusCommon.cCrypt.Encrypt(JsonConvert.SerializeObject(frr, Formatting.Indented));
                System.IO.File.WriteAllText(System.IO.Path.Combine(UnifiedLocalRepositoryRootFolder, k_FirmwareRevisionPath), encryptedFw);
            }
            catch (Exception)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        ///  This is used to get the default options for imperial, metric from States
        /// </summary>
        /// <param name="iJurisdictionID"></param>
        /// <returns></returns>
        public static OfflineJurisdictionDR getOfflineJurisdictionInfoByID(int iJurisdictionID)
        {
            try
            {
                var blr = OpenRepository<UnifiedBaseLocalRepository>(k_BasePath);
                // Returns the first jurisdiction with a matching id, or null. An exception while
                // reading, such as a null Jurisdictions list, is swallowed and also gives null.
                if (blr != null)
                    return blr.Jurisdictions.Where(x => x.JurisdictionID == iJurisdictionID).FirstOrDefault();
            }
            catch (Exception)
            {      }

            return null;
        }

        /// <summary>
        /// Same lookup keyed on StateRegionID instead of JurisdictionID, with the same null
        /// results.
        /// </summary>
        public static OfflineJurisdictionDR getOfflineJurisdictionInfoByStateRegionID(int iRegionOfConvictionID)
        {
            try
            {
                var blr = OpenRepository<UnifiedBaseLocalRepository>(k_BasePath);
                if (blr != null)
                    return blr.Jurisdictions.Where(x => x.StateRegionID == iRegionOfConvictionID).FirstOrDefault();
            }
            catch (Exception)
            {   }

            return null;
        }

        #endregion

        #region Getters

        /// <summary>
        /// Load from serialized file
        /// </summary>
        /// <typeparam name="TRepository"></typeparam>
        /// <param name="repository"></param>
        /// <returns></returns>
        internal static TRepository OpenRepository<TRepository>(string repository) where TRepository : new()
        {
            if (UnifiedLocalRepositoryRootFolder == null)
                return default(TRepository);

            // repository is a file name relative to the root folder, such as
            // UnifiedBaseLocalRepository.json.
            var rLoci = System.IO.Path.Combine(UnifiedLocalRepositoryRootFolder, repository);
            try
            {
                string encryptedvz = System.IO.File.ReadAllText(rLoci);
                string decryptedvz = PlusCommon.cCrypt.Decrypt(encryptedvz);

                TRepository vz = default(TRepository);
                // If the decrypted text is not valid JSON, the raw file text is parsed instead.
                // This lets an unencrypted JSON file load, provided Decrypt itself did not throw
                // on it.
                try
                {
                    vz = JsonConvert.DeserializeObject<TRepository>(decryptedvz);
                }
                catch (JsonReaderException)
                {
                    vz = JsonConvert.DeserializeObject<TRepository>(encryptedvz);
                }

                return vz;
            }
            catch (Exception)
            {
                return default(TRepository);
            }
        }

        #endregion
    }
}
