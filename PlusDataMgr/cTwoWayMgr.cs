/*
 * A data manager that passes its configuration and sConnectionStringJur connection string straight
 * to cDataMgrBase; its four public packet methods have empty bodies, so each call returns at once
 * without touching the database.
 */
using PlusCommon;
using PlusDataTransfer;
using Npgsql;
using PAMDataTransfer.TwoWay;
using PAMDataTransfer;

namespace PlusDataMgr
{
	public class cTwoWayMgr : cDataMgrBase
	{
        public cTwoWayMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur)
		{
		}

        #region Partial Methods
		public void GetTwoWayPacketsForVehicle(long vehicleID, int iStatusID)
        {
        }

		public void GetTwoWayPacketsForClient(long ClientID)
        {
        }

		public void GetTwoWayPacketsForSerial(string serial)
        {
        }

		public void SaveTwoWayPacket(eTwoWayType twoWayType, string payload, int addBy, string serial, long VehicleID, long ClientID)
        {
        }
        #endregion
    }
}
