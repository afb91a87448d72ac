using System;

namespace PlusDomain
{
    [Serializable]
    public class OptionSettingDO
    {
        public int OptionSettingID { get; set; }
        public int LocationID { get; set; }
        public string Description { get; set; }
        public bool DefaultSetting { get; set; }
        public int Grace_Period_Before_Serv { get; set; }
        public int Grace_Period_After_Serv { get; set; }
    }

    public class OptionSetting : OptionSettingDO
    {
    }
}
