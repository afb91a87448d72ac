using System;

using System.Xml.Serialization;

using PlusCommon;
using PlusBusiCommon;

namespace BRIROZO
{
    /// <summary>
    /// A distinct XML type name keeps this class separate from the base cClientEnroll when
    /// serialized.
    /// </summary>
    public partial class cClientEnroll : PlusBusi.cClientEnroll
    {
    }
}
