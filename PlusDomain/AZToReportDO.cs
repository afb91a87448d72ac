/*
 * Serializable base fields for AZToReport, holding a single EventlogID value.
 */
namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;
    
    [Serializable]
    public partial class AZToReportDO
    {
        public int EventlogID { get; set; }
    }
}
