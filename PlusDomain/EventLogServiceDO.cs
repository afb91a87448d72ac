/*
 * Serializable fields of EventLogService, including install, deinstall and monitor flags that are
 * set independently of each other.
 */
namespace PlusDomain
{
    using System;

    [Serializable]
    public partial class EventLogServiceDO
    {
        /// <summary>
        /// Keeps a parameterless constructor available even if another partial part declares one.
        /// </summary>
        public EventLogServiceDO()
        {
        }

        public int EventLogServiceID { get; set; }
        public string Description { get; set; }
        public int LanguageID { get; set; }
        public int FunctionID { get; set; }
        public bool IsInstall { get; set; }
        public bool IsDeinstall { get; set; }
        public bool IsMonitor { get; set; }
    }
}
