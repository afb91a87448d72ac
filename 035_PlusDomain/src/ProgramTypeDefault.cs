using System;

namespace PlusDomain
{
    [Serializable]
    public class ProgramTypeDefaultDO
    {
        public int ProgramTypeDefaultID { get; set; }
        public int ProgramTypeID { get; set; }
        public int? FeeGroupID { get; set; }
        public int? MonIntvl { get; set; }
        public int? MonIntvlUnit { get; set; }
        public int? OptionSettingID { get; set; }
    }

    public class ProgramTypeDefault : ProgramTypeDefaultDO
    {
    }
}
