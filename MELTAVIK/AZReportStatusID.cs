/*
 * Statuses a report can have, numbered from zero.
 */
namespace MELTAVIK
{
    public enum AZReportStatusID
    {
        /// <summary>
        /// Being zero, SENT is also the default value.
        /// </summary>
        SENT,
        FAILED,
        NOTSENT,
        HELD,        
        TOAPPROVE,     
    }
}
