/*
 * Declares a class with no members; its instances can still be serialized.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cNMSearchCriteria
    {
    }
}
