/*
 * Carries three string values, GateID, CardType and CCLastFour, with no behaviour of its own.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cTaldeToReturn
    {
        public string GateID { get; set; }
        public string CardType { get; set; }
        public string CCLastFour { get; set; }
    }
}
