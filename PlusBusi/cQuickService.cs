using System;
using System.Collections.Generic;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>Quick Service: what a service run sends to and gets from the web service, and its step log.</summary>
    [Serializable]
    public class cQuickService : cPlusBusiBase
    {
        public cQuickService() { }

        public cQuickService(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        /// <summary>One line of a service run's log: the step and how it went.</summary>
        [Serializable]
        public class QuickServiceLogItem
        {
            public long ClientID { get; set; }
            public int AppointmentID { get; set; }
            public string Serial { get; set; }
            public int JurisdictionID { get; set; }
            public int QSServiceStepID { get; set; }
            public int? QSServiceStepResultID { get; set; }
            public string QSServiceStepResultDetails { get; set; }
            public int AddBy { get; set; }
            public DateTime AddDT { get; set; }
        }

        /// <summary>The connected unit a service run starts with.</summary>
        [Serializable]
        public class QuickServiceStartRequest
        {
            public long ClientID { get; set; }
            public int JurisdictionID { get; set; }
            public int LocationID { get; set; }
            public int WebUserID { get; set; }
            public string HandsetSerial { get; set; }
            public int HandsetFWVersion { get; set; }
            public string RelaySerial { get; set; }
            public int RelayFWVersion { get; set; }
            public string CameraSerial { get; set; }
            public int CameraFWVersion { get; set; }
            public bool IsHandsetOnlyService { get; set; }
            public cClientWarmupTimesDR WarmupTimes { get; set; }
        }

        /// <summary>What the web service knows for the run: the client, the location, the unit's installs and rules.</summary>
        [Serializable]
        public class QuickServiceStartResponse
        {
            public ClientDO oClient { get; set; }
            public cLocationDR oLocationInfo { get; set; }
            public List<cInstallDR> Installs { get; set; }
            public object ClientsOptions { get; set; }
            public List<RegionRuleDetailDR> RegionRules { get; set; }
            public int? ProgramTypeID { get; set; }
        }

        /// <summary>The client's account values the Quick Service invoice starts from.</summary>
        [Serializable]
        public class QSInvoiceItems
        {
            public long ClientID { get; set; }
            public int FeeGroupID { get; set; }
            public bool Indigent { get; set; }
            public bool ClientHasActiveCard { get; set; }
            public DateTime PaidToDT { get; set; }
            public DateTime NextServiceDate { get; set; }
            public int MonIntvl { get; set; }
            public string DateFormat { get; set; }
        }
    }
}
