/*
 * Request states numbered from 1; this using supplies DescriptionAttribute for readable text.
 */
using System.ComponentModel;

namespace PlusDomain {
    public enum InventoryRequestStatus {
        Requested = 1,
        Filled = 2,       
        [Description("Partially Filled")]
        PartiallyFilled = 3,
        Cancelled = 4
    }
}
