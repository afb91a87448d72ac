/*
 * Serializable fields of MDFile.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class MDFileDO
    {
        public int MDFileID { get; set; }
        public string MDFileName { get; set; }
        public Nullable<System.DateTime> DateStamp { get; set; }
        /// <summary>
        /// Has three states: null, true or false. Exception == true is false when the value is
        /// null.
        /// </summary>
        public Nullable<bool> Exception { get; set; }
    }
}
