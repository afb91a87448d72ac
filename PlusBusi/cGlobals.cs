namespace PlusBusi
{
    /// <summary>Business-wide values; callers name it only through using aliases so far.</summary>
    public static class cGlobals
    {
    }
}
