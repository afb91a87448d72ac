/*
 * Serializable reason entry: a ReasonCode with separate LogText and DisplayText strings.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class MOViolationReasonDO
    {
        public int MOViolationReasonID { get; set; }
        public string ReasonCode { get; set; }
        public string LogText { get; set; }
        public string DisplayText { get; set; }
       
    }
}
