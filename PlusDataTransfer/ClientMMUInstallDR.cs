/*
 * Serializable carrier for a single install status number, InstallStatus.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class ClientMMUInstallDR
    {
        public int InstallStatus { get; set; }
    }
}
