using System;
using PlusDomain.Manu;

namespace PlusDomain
{
    /// <summary>
    /// ParamType Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class ParamTypeDO
    {
        /// <summary>
        /// ParamTypeID is a byte, so at most 256 distinct IDs fit.
        /// </summary>
        public byte ParamTypeID { get; set; }
        public string Description { get; set; }
        public int LanguageID { get; set; }
    }

    /// <summary>
    /// ParamType Domain Object, used for data entry.
    /// </summary>
    public class ParamType : ParamTypeDO
    {
        public ParamType()
        {
            // Starts empty so report parameters can be added without a null check.
            this.ReportParams = new System.Collections.Generic.List<ReportParam>();
        }

        public virtual Language Language { get; set; }
        public virtual System.Collections.Generic.ICollection<ReportParam> ReportParams { get; set; }
    }
}
