namespace PlusDataTransfer
{
    /// <summary>
    /// Events the device web page sends to the client; the handler compares the event text
    /// with these names (string constants, so a Select Case on the text needs no conversion).
    /// </summary>
    public static class JQESDeviceServerEvent
    {
        public const string Shutdown = "Shutdown";
    }
}
