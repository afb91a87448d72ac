/*
 * Has no members, so instances of it hold no data at all.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClient_ListMonitorDR
    {
    }
}
