namespace PlusDataTransfer
{
    /// <summary>
    /// The payment members an invoice form reads through a cast, whatever grid row class it holds.
    /// </summary>
    public interface cPaymentInt
    {
        int PaymentTypeID { get; set; }
        bool IsValid { get; }
    }
}
