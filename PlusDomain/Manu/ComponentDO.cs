/*
 * Serializable fields of Component.
 */
namespace PlusDomain.Manu
{
    using System;
    
    [Serializable]
    public partial class ComponentDO
    {
        public int ComponentID { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// Nullable, so Hide == true is false when the value is null.
        /// </summary>
        public Nullable<bool> Hide { get; set; }
    }
}
