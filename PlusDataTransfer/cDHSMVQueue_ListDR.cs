/*
 * Declares no members, so a serialized instance carries no values.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cDHSMVQueue_ListDR
    {
    }
}
