/*
 * Holds a tampering flag and three free-text comment strings as one serializable record.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cTamperingCommentsDR
    {
        public bool Tampering { get; set; }
        public string TamperingComments { get; set; }
        public string TechnicianComments { get; set; }
        public string ClientComments { get; set; }
    }
}
