/*
 * Serializable exception entry: a numeric ExceptionCode and FailType, with Error, RecordType and
 * Description text.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class NMExceptionDO
    {
        public int NMExceptionID { get; set; }
        public int ExceptionCode { get; set; }
        public string Error { get; set; }
        public string RecordType { get; set; }
        public string Description { get; set; }
        public int FailType { get; set; }
    }
}
