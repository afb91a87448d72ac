namespace SharedBusi.Plus2
{
    /// <summary>
    /// A processing-log row of the Plus2 service's getProcessingLogs (the generated contract dropped it).
    /// Nothing reads its fields, so it carries none.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="ProcessingLog", Namespace="http://schemas.datacontract.org/2004/07/PlusDataTransfer")]
    public class ProcessingLog
    {
    }
}
