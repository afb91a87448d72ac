/*
 * Exposes REST operations that each gather data through the UnifiedBusiness classes or the
 * database context and return it as a JSON string produced by Newtonsoft. The base repository
 * bundles event code descriptions and jurisdictions with a server timestamp. The other operations
 * return one location's repository, the requested unit option sets, firmware revisions for a
 * jurisdiction, or the jurisdictions alone. Every call builds its own objects, so no state is
 * carried between requests.
 */
using System;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Activation;
using System.ServiceModel.Web;
using UnifiedDomain;
using System.Data.SqlClient;
using Microsoft.EntityFrameworkCore.Infrastructure;
using UnifiedBusiness;
using Newtonsoft.Json;


namespace UnifiedLocalRepositoryWebService
{
    [ServiceContract(Namespace = "", Name = "UnifiedLocalRepositoryWebService")]
    [AspNetCompatibilityRequirements(RequirementsMode = AspNetCompatibilityRequirementsMode.Allowed)]
    public class LocalRepositoryWebService
    {
        [OperationContract]
        [WebGet(UriTemplate = "/BaseLocalRepository")]
        public string BaseLocalRepository()
        {
            UnifiedContext LFc = new UnifiedContext("UnifiedContext");

            UnifiedBaseLocalRepository baseLocalRepository = new UnifiedBaseLocalRepository();
            // Server local time at the moment the repository is assembled, so clients can tell
            // when their copy was built.
            baseLocalRepository.TimeStamp = DateTime.Now;
            
            // Fill EventDesriptions
            foreach(EventLogCodeType elct in LFc.EventLogCodeTypes.ToList<EventLogCodeType>())
            {
                // Keyed by code type id; Add throws if two rows share an id, and the sorted
                // dictionary serializes in ascending id order.
                baseLocalRepository.EventDescriptions.Add(elct.EventLogCodeTypeId, elct.Description);
            }

            // Get Jurisdictions
            OfflineJurisdiction oj = new OfflineJurisdiction();
            baseLocalRepository.Jurisdictions = oj.GetJurisdictionds();

            return JsonConvert.SerializeObject(baseLocalRepository);
        }  

        [OperationContract]
        [WebGet(UriTemplate = "/LocationLocalRepository/{locationId_Plus_String}")]
        public string LocationLocalRepository(string locationId_Plus_String)
        {
            // The segment must be a plain integer such as "12"; Parse throws FormatException on
            // other text and OverflowException beyond the Int32 range.
            int locationId = Int32.Parse(locationId_Plus_String);

            UnifiedBusiness.Options lr = new UnifiedBusiness.Options();

            return JsonConvert.SerializeObject(lr.GetLocationLocalRepository(locationId));
        }


        /// <summary>
        /// An array cannot travel in a query string, so the ids come as the JSON body of a POST.
        /// </summary>
        [OperationContract]
        [WebInvoke(Method = "POST", UriTemplate = "/LoadOptionsRepository", RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        public string LoadOptionsRepository(int[] unitOptionSetIds)
        {
            return JsonConvert.SerializeObject(new UnifiedBusiness.Options().GetUnitOptionSets(unitOptionSetIds));
        }

        [OperationContract]
        [WebGet(UriTemplate = "/LoadFirmwareRevisionRepository?JurisdictionID={JurisdictionID}", RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        public string LoadFirmwareRevisions(Int32 JurisdictionID)
        {
            // WCF converts the JurisdictionID query value to Int32 before this method runs.
            return JsonConvert.SerializeObject(new UnifiedBusiness.FirmwareRevision().GetFirmwareRevisions(JurisdictionID));
        }

        [OperationContract]
        [WebGet(UriTemplate = "/LoadJurisdictions", RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        public string LoadJurisdictions()
        {
            return JsonConvert.SerializeObject(new OfflineJurisdiction().GetJurisdictionds());
        }
    }
}
