namespace PlusBusiCommon
{
    /// <summary>The program a request was made from (stored with the request, e.g. ArisRequest.RequestBy).</summary>
    public enum cBusinessApp
    {
        Web = 1,
    }
}
