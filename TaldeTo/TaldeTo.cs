using System.Configuration;

namespace TaldeTo
{
    /// <summary>
    /// The gateway settings the API classes share: the transaction and the statistics/images base URLs
    /// (app settings TaldeToTransURL and TaldeToStatsURL) and the debug flag that keeps the raw bodies.
    /// </summary>
    public class TaldeTo
    {
        public string transURL = ConfigurationManager.AppSettings["TaldeToTransURL"] ?? "";
        public string statsURL = ConfigurationManager.AppSettings["TaldeToStatsURL"] ?? "";
        public bool debug = false;

        public TaldeTo() { }

        public TaldeTo(string transurl, string statsurl, bool Debug = false)
        {
            transURL = transurl;
            statsURL = statsurl;
            debug = Debug;
        }
    }
}
