namespace PlusCommon
{
    /// <summary>Program-wide values; callers name it only through using aliases so far.</summary>
    public static class cGlobals
    {
    }
}
