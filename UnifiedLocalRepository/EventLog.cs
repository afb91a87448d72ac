/*
 * Turns a numeric event log code into description text. EventDescriptionX1 queries the database
 * directly, while EventDescription reads the encrypted base repository file through
 * UnifiedLocalRepositoryManager.OpenRepository.
 */
using Newtonsoft.Json;
using System.Linq;
using static UnifiedBusiness.Options;
using UnifiedLocalRepositoryWebService;

namespace UnifiedLocalRepository
{
    public class EventLog
    {
        /// <summary>
        /// Get the eventlogtypecode description from unified. For the EDP's. Done this way not to be dependant on another webservice call.
        /// </summary>
        /// <param name="logCode"></param>
        /// <returns></returns>
        public static string EventDescriptionX1(int logCode)
        {
            using (var context = new UnifiedDomain.UnifiedContext("UnifiedContext"))
            {
                // Takes the first row whose id equals logCode. With no match the code is echoed
                // instead, so 42 gives "EventLogCodeTypeId Not in Unified: 42".
                var z = context.EventLogCodeTypes.Where(c => c.EventLogCodeTypeId == logCode).FirstOrDefault();
                if (z != null)
                {
                    return z.Description;
                }

                return "EventLogCodeTypeId Not in Unified: " + logCode.ToString();
            }
        }

        public static string EventDescription(int logCode)
        {
            var or = UnifiedLocalRepositoryManager.OpenRepository<UnifiedBaseLocalRepository>(UnifiedLocalRepositoryManager.k_BasePath);

            // An empty string means the base file could not be opened, unlike "Unknown Event (42)"
            // for a code missing from a loaded file.
            if (or == null)
                return "";

            if (or.EventDescriptions.ContainsKey(logCode))
                return or.EventDescriptions[logCode];

            return "Unknown Event (" + logCode.ToString() + ")";
        }
    }
}
