/*
 * Serializable fields of SystemMessageView.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class SystemMessageViewDO
    {
        public int SystemMessageViewID { get; set; }
        public int SystemMessageID { get; set; }
        /// <summary>
        /// False on a new instance until set. AddDT likewise reads DateTime.MinValue until set.
        /// </summary>
        public bool Viewed { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
    }
}
