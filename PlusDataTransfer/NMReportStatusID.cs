namespace PlusDataTransfer
{
    /// <summary>
    /// Report status filter passed through to the New Mexico report lists; no caller names a
    /// member.
    /// </summary>
    public enum NMReportStatusID
    {
    }
}
