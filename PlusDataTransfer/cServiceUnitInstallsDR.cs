/*
 * Serializable pair of one verify-install result and a list of relay and camera install rows, both
 * null until assigned.
 */
using System;
using System.Collections.Generic;

namespace PlusDataTransfer
{
    [Serializable]
    public class cServiceUnitInstallsDR
    {
        public cServiceVerifyInstallDR ServiceVerifyInstallDR { get; set; }
        public List<cUnit_RelayCameraInstallInfoDR> RelayAndCameraInstalls { get; set; }
    }
}
