namespace PlusDataTransfer
{
    /// <summary>
    /// The detail-line members an invoice form reads or sets through a cast.
    /// </summary>
    public interface cInvoiceDetailInt
    {
        int? ServiceFeeID { get; }
        short? Qty { get; set; }
        bool AllowZeroQuantity { get; set; }
        bool IsValid { get; }
    }
}
