/*
 * Declares the FC250 engine run types, numbered from zero, with alias names that reuse existing
 * values.
 */
#region Using
using System.Windows.Forms;
using PlusDomain;
using PlusClientData;
using PlusDataTransfer;
using Newtonsoft.Json;
using PlusCommon;

#endregion

namespace PlusDeviceHandler
{
    public partial class FC250 : Device
    {
        public enum eEngineRunType 
        { 
            /// <summary>
            /// Values run VOLT 0, TACH 1, ALT 2, RISEVOLT 3, so every alias below compares equal to
            /// one of them.
            /// </summary>
            VOLT = 0, 
            TACH, 
            ALT, 
            RISEVOLT,
            // The other names callers use for these run types.
            Tachometer = TACH,
            Rpm = TACH,
            erMech = TACH,
            AlternatorSwitch = ALT,
            erElec = ALT
        };
    }
}
