namespace SerDeviceComm
{
    /// <summary>The camera LEDs (Green, Red, Blue, camera) and the RTU LEDs (GREEN_1 ... YELLOW_2).</summary>
    public enum eLedTypes
    {
        Green,
        Red,
        Blue,
        camera,
        GREEN_1,
        GREEN_2,
        YELLOW_1,
        YELLOW_2
    }

    /// <summary>LED_OFF and Off are one state: the RTU callers spell it one way, the camera callers the other.</summary>
    public enum eLedStates
    {
        Off,
        On,
        Flash,
        flashred,
        LED_OFF = Off
    }
}
