/*
 * Serializable pair of a service step ID and its name.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cQSServiceStepDR
    {
        public int QSServiceStepID { get; set; }
        public string Name { get; set; }
    }
}
