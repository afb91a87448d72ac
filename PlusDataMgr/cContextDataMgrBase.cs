/*
 * Holds two connection strings, read once from application configuration when the type is first
 * used, for subclasses that open their own connections.
 */
using System.Configuration;
using Npgsql;
using PlusDataMgr.PlusBaseContext;
using PlusCommon;

namespace PlusDataMgr
{
    public class cContextDataMgrBase
    {
        public static string PlusBaseConnstring = ConfigurationManager.ConnectionStrings["PlusBaseDb"].ConnectionString;
        public static string HyperionConnstring = ConfigurationManager.ConnectionStrings["HyperionDb"].ConnectionString;

        public cContextDataMgrBase() {}
    }
}
