namespace PlusDataTransfer
{
    /// <summary>
    /// Jurisdiction codes compared by name with a driver's licence state.
    /// </summary>
    public enum cJusticeType
    {
        MD
    }
}
