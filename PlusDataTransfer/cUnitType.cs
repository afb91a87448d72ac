using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cUnitType
    {
        public string Description { get; set; }

        /// <summary>A unit type is a camera when its description names one.</summary>
        public bool IsCamera()
        {
            return Description != null && Description.IndexOf("camera", StringComparison.OrdinalIgnoreCase) >= 0;
        }
    }
}
