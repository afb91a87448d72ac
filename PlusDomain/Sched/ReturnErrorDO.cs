/*
 * Serializable error entry: an id, a text ReturnErrorCode and a description.
 */
namespace PlusDomain.Sched
{
    using System;
    
    [Serializable]
    public partial class ReturnErrorDO
    {
        public int ReturnErrorID { get; set; }
        public string ReturnErrorCode { get; set; }
        public string Description { get; set; }
    }
}
