/*
 * Provides inventory-request operations for one jurisdiction. Most methods create a new
 * cInventoryMgr from the config and jurisdiction connection string and forward their arguments to
 * it. The exception is CreateInventoryRequestDetails, which builds an in-memory
 * InventoryRequestDetail table with one requested unit per unit-type ID. That table is not saved
 * here. Its DataTable type matches the input of BulkInsertToDataBase, so a caller can pass it
 * there after getting a request ID from CreateInventoryRequest.
 */
using System;
using System.Collections.Generic;
using System.Data;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;
using PlusDomain;
using PlusBusiCommon;

namespace PlusBusi
{
    /// <summary>
    /// Inventory business class
    /// </summary>
    public class cInventory : cPlusBusiBase
    {
        #region constructors

        public cInventory() { }

        public cInventory(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo) { }

        #endregion

        #region public methods

        /// <summary>
        /// The optional isPurchase and lClientID arguments are passed to the manager unchanged; the
        /// returned int is whatever cInventoryMgr.CreateInventoryRequest produces.
        /// </summary>
        public int CreateInventoryRequest(int iLocationID, int invRequestStatusID, string spInstuction, int iWebUserID, bool isPurchase = false, long? lClientID = null)
        {
            cInventoryMgr oInventoryMgr = new cInventoryMgr(this.ConfigInfo(), this.GetConnectionStringJur());
            return oInventoryMgr.CreateInventoryRequest(iLocationID, invRequestStatusID, spInstuction, iWebUserID, isPurchase, lClientID);
        }

        /// <summary>
        /// A lVehicleID of 0 is the default and is passed through as given, so any meaning of zero
        /// is decided by the manager.
        /// </summary>
        public bool CancelInventoryRequestByClientID(long lClientID, int iJurID, long lVehicleID = 0)
        {
            cInventoryMgr oInventoryMgr = new cInventoryMgr(this.ConfigInfo(), this.GetConnectionStringJur());
            return oInventoryMgr.CancelInventoryRequestByClientID(lClientID, iJurID, lVehicleID);
        }

        /// <summary>
        /// The table goes straight to the manager's bulk insert; no columns or rows are checked
        /// first.
        /// </summary>
        public void BulkInsertToDataBase(DataTable dt)
        {
            cInventoryMgr oInventoryMgr = new cInventoryMgr(this.ConfigInfo(), this.GetConnectionStringJur());
            oInventoryMgr.BulkInsertToInventoryRequestDetail(dt);
        }

        /// <summary>
        /// This method is to get UnitTypes for doing an install
        /// </summary>
        /// <param name="AptStartDate"></param>
        /// <param name="ClientID"></param>
        /// <param name="LocationID"></param>
        /// <param name="ServiceID"></param>
        public List<int> GetUnitTypesToOrderForInstall(DateTime AptStartDate, long ClientID, int LocationID, int ServiceID)
        {
            cInventoryMgr oInvMgr = new cInventoryMgr(this.ConfigInfo(), this.GetConnectionStringJur());
            List<int> iUnitTypeIDs = oInvMgr.GetUnitTypesToOrderForInstall(AptStartDate, ClientID, LocationID, ServiceID);
            return iUnitTypeIDs;
        }

        /// <summary>
        /// Builds the table but does not save it. Each unit-type ID becomes one row with quantity
        /// 1, NBUnitTypeId 0 and OverOrdered false. A repeated ID gives a repeated row. The
        /// description comes from the stored unit type, with null replaced by an empty string.
        /// </summary>
        public DataTable CreateInventoryRequestDetails(int iInventoryRequestID,
                    List<int> iUnitTypes, int iWebUserID)
        {
            DataTable oInvRequestDetailDT = new DataTable();
            oInvRequestDetailDT.TableName = "InventoryRequestDetail";
            oInvRequestDetailDT.Columns.Add(new DataColumn("InventoryRequestId", typeof(System.Int32)));
            oInvRequestDetailDT.Columns.Add(new DataColumn("UnitTypeId", typeof(System.Int32)));
            oInvRequestDetailDT.Columns.Add(new DataColumn("NBUnitTypeId", typeof(System.Int32)));
            oInvRequestDetailDT.Columns.Add(new DataColumn("Description", typeof(string)));
            oInvRequestDetailDT.Columns.Add(new DataColumn("QuantityRequested", typeof(int)));
            oInvRequestDetailDT.Columns.Add(new DataColumn("OverOrdered", typeof(bool)));
            
            cUnitMgr oUnitM = new cUnitMgr(ConfigInfo(), GetConnectionStringJur());
            cUnitType oUnitType = new cUnitType();

            // Each ID is wrapped in its own try, so one bad ID is logged and skipped while the
            // rest still become rows. For example, IDs [3, 7] where the lookup for 7 throws give a
            // one-row table for 3.
            foreach (int iUnitTypeID in iUnitTypes)
            {
                try
                {
                    bool bOverOrdered = false;
                    oUnitType = oUnitM.GetUnitTypeByUnitTypeID(iUnitTypeID);
                    // If the lookup returns null, reading Description throws
                    // NullReferenceException; the catch below logs it and skips the row.
                    string sDescription = (oUnitType.Description == null) ? "" : oUnitType.Description;
                    int QuantityRequested = 1;                    
                    DataRow oRow = oInvRequestDetailDT.NewRow();
                    oRow["InventoryRequestId"] = iInventoryRequestID;
                    oRow["UnitTypeId"] = iUnitTypeID;
                    oRow["NBUnitTypeId"] = 0;
                    oRow["Description"] = sDescription;
                    oRow["QuantityRequested"] = QuantityRequested;
                    oRow["OverOrdered"] = bOverOrdered;
                    
                    oInvRequestDetailDT.Rows.Add(oRow);                    
                }
                catch (Exception ex)
                {
                    cErrorLog oErrorLog = new cErrorLog(this.JurInfo(), this.ConfigInfo());
                    string sInnerException = "";
                    if (ex != null && ex.InnerException != null)
                        sInnerException = ex.InnerException.ToString();
                    oErrorLog.WriteErrorLog("Create Inventory Request Details failed: " + ex.Message.ToString(), sInnerException, LocationID.NA, (WebUserID)iWebUserID, ErrorLogSourceID.PlusBusi, "cInventory.cs");
                }
            }
            return oInvRequestDetailDT;
        }


        #endregion
    }
}
