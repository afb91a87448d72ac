namespace PlusDataTransfer
{
    public class cFirmwareUpdateDR
    {
        /// <summary>
        /// Device whose firmware version is reported to the back end.
        /// </summary>
        public enum eWebDeviceType
        {
            MMUHandset,
            MMUBase,
            PAMv3Base,
            PAMv3Sampler
        }
    }
}
