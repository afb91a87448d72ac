/*
 * Serializable pairing of an EventlogServiceID with an MOServiceCode1 text value.
 */
namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;
    
    [Serializable]
    public partial class MOServiceCodeDO
    {
        public int EventlogServiceID { get; set; }
        public string MOServiceCode1 { get; set; }
    }
}
