/*
 * Enumerates three servers, pairing each explicit numeric value with display text via Description
 * attributes.
 */
#region Usings

using System.ComponentModel;

#endregion

namespace PlusWebCommon
{
    public enum PlusServer
    {
        [Description("USA")]
        USA = 1,

        [Description("AUS")]
        Australia = 2,

        [Description("EU Alliance")]
        EUAlliance = 3
    }  

}
