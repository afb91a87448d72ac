using System;

namespace PlusDomain
{
    /// <summary>The client's list holds ProgramTypeDefaultDO rows; enrolment casts them to ProgramTypeDefault and back.</summary>
    [Serializable]
    public class ProgramTypeDefault
    {
        public int ProgramTypeDefaultID { get; set; }
        public int ProgramTypeID { get; set; }
        public int? FeeGroupID { get; set; }
        public int? MonIntvl { get; set; }
        public int? MonIntvlUnit { get; set; }
        public int? OptionSettingID { get; set; }
    }

    [Serializable]
    public class ProgramTypeDefaultDO : ProgramTypeDefault
    {
    }
}
