/*
 * A serializable type that declares no properties and so carries no data.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMDClientGridData
    {
    }
}
