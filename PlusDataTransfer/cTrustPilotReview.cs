/*
 * Holds one review record: email, a Stars count, brand, product and two timestamps, which read
 * DateTime.MinValue when unset.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cTrustPilotReview
    {
        public string Email { get; set; }
        public int Stars { get; set; }
        public string Brand { get; set; }
        public string Product { get; set; }
        public DateTime createdAt { get; set; }
        public DateTime updatedAt { get; set; }
    }
}
