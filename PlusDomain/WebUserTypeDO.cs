/*
 * Serializable user type: an integer id and a text description.
 */
namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;
    
    [Serializable]
    public partial class WebUserTypeDO
    {
        public int WebUserTypeID { get; set; }
        public string Description { get; set; }
    }
}
