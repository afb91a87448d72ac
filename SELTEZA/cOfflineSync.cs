#region

using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;
using System;
using System.Collections.Generic;

#endregion

namespace SELTEZA
{
    /// <summary>
    ///     Class for cOfflineSync - adds the client's grant base amount and grant balance to the offline snapshot rows.
    /// </summary>
    [Serializable]
    public class cOfflineSync : PlusBusi.cOfflineSync
    {
        #region Constructors

        /// <summary>
        ///     Constructor
        /// </summary>
        public cOfflineSync(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        { }

        #endregion

        /// <summary>
        ///     Gets the offline snapshot and fills each row with the client's grant base amount and grant balance.
        /// </summary>
        public override List<cOfflineSnapshotDR> GetOfflineSnapshot(DateTime dBeginSyncDT, DateTime dEndSyncDT,
            LocationID iLocationID, int iLastRecord, int iReturnSize, long iClientID)
        {
            // The base query is reused so paging and the location filter stay unchanged. Only the
            // two grant fields are added to each row.
            var oDataList = base.GetOfflineSnapshot(dBeginSyncDT, dEndSyncDT, iLocationID, iLastRecord, iReturnSize,
                iClientID);
            decimal nGrantBalance;

            // One client object serves every row, and each row runs its own grant query, so the
            // cost grows with the number of rows returned.
            var oClient = Create<cClient>();
            foreach (var cDataRow in oDataList)
            {
                // JurSpecD1 holds the grant base and JurSpecD2 the remaining balance. A client
                // with no open enrollment gets zero in both.
                cDataRow.JurSpecD1 = oClient.GetMNGrantBaseAndBalance(cDataRow.ClientID, out nGrantBalance);
                cDataRow.JurSpecD2 = nGrantBalance;
            }
            return oDataList;
        }
    }
}
