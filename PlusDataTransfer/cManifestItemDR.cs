/*
 * Serializable entry giving a transaction's type code, time and file name.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cManifestItemDR
    {
        public int TransactionType { get; set; }
        public DateTime TransactionDT { get; set; }
        public string TransactionFile { get; set; }
    }
}
