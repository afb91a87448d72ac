namespace UnifiedBusiness
{
    /// <summary>A client's own option value, as Options.SaveClientOptions takes it (which stores nothing yet).</summary>
    public class ClientOption
    {
    }
}
