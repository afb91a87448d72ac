/*
 * Creates a UnifiedContext for the "UnifiedContext" connection name when constructed and holds it
 * in a private field for the instance.
 */
using System.Data.SqlClient;
using UnifiedDomain;


namespace UnifiedBusiness
{
    internal class EventLog
    {
        private UnifiedContext _Context;
        public EventLog()
        {
            _Context = new UnifiedContext("UnifiedContext"); ;
        }
        
        public static void GetSerialNumberEvents(EventLog eventLog)
        {
           
        }
            
    }
}
