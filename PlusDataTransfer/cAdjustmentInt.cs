namespace PlusDataTransfer
{
    /// <summary>
    /// The adjustment members an invoice form reads through a cast.
    /// </summary>
    public interface cAdjustmentInt
    {
        bool IsValid { get; }
    }
}
