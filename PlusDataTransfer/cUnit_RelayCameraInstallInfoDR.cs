/*
 * Pairs a unit serial with an isRelay flag, nothing more.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cUnit_RelayCameraInstallInfoDR
    {
        public string Serial { get; set; }
        public bool isRelay { get; set; }
    }
}
