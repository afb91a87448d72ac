// Stand-in for the Colorado servicing-compliance operations of the Plus2 web service (012 SharedBusi.Plus2
// LSA_Service): the vehicle's compliance account, the driver/vehicle details the state calls need, and the
// transmission records. They answer at the Plus2 service's address, next to Plus2Service's operations.
using System;
using System.Linq;
using System.ServiceModel;
using Newtonsoft.Json.Linq;
using SharedBusiCommon.COServicingCompliance;

namespace BackEnd.Partners
{
    /// <summary>The Colorado operations SharedBusi calls, named and placed as the Plus2 contract has them.</summary>
    [ServiceContract(Name = "LSA_Service", Namespace = "http://v2.interlockportal.example/LSA_Webservice/")]
    public interface IColoradoCompliance
    {
        [OperationContract] ServicingComplianceDO GetColoradoServicingCompliance(long vehicleID, int nJurID);
        [OperationContract] ClientVehicleDetails GetColoradoClientVehicleDetails(long vehicleID, int nJurID);
        [OperationContract] bool SaveColoradoServicingCompliance(ServicingComplianceDO record, int nJurID);
        [OperationContract] bool InsertColoradoXmitRecord(long vehicleID, int recordType, string data, ref int taskRunDetailID, ref int taskRunLogID);
        [OperationContract] void UpdateColoradoXmitRecord(int taskRunDetailID, int taskRunLogID, bool isSuccess, string returnValue, string notes);
    }

    /// <summary>The Plus2 service with the Colorado operations added (one service object for the one address).</summary>
    public class Plus2Colorado : Plus2Service, IColoradoCompliance
    {
        private readonly Store S;

        public Plus2Colorado(Store oStore) : base(oStore) { S = oStore; }

        /// <summary>The vehicle's stored compliance account; null while none was saved.</summary>
        public ServicingComplianceDO GetColoradoServicingCompliance(long vehicleID, int nJurID)
        {
            lock (S.Lock) return Store.As<ServicingComplianceDO>(S.Find("COServicingCompliance", "VehicleId", vehicleID));
        }

        /// <summary>The vehicle, its client (the driver) and the client's location; null for an unknown vehicle.</summary>
        public ClientVehicleDetails GetColoradoClientVehicleDetails(long vehicleID, int nJurID)
        {
            lock (S.Lock)
            {
                JObject oVehicle = S.Find("Vehicles", "VehicleID", vehicleID);
                JObject oClient = oVehicle == null ? null : S.Find("Clients", "ClientID", (long)oVehicle["ClientID"]);
                if (oClient == null) return null;
                JObject oLocation = S.Find("Locations", "LocationID", (int)oClient["LocationID"]);
                JObject oMake = S.Find("VehicleMake", "ID", (int?)oVehicle["VehicleMakeID"] ?? 0);
                return new ClientVehicleDetails
                {
                    DriverDateOfBirth = (DateTime?)oClient["DOB"] ?? DateTime.MinValue,
                    DriversLicenseNumber = (string)oClient["DLNum"],
                    LocationId = (string)oClient["LocationID"],
                    LocationName = (string)oLocation?["Name"],
                    LicensePlateNumber = (string)oVehicle["LicensePlate"],
                    LicensePlateState = (string)oVehicle["LicensePlateState"] ?? (string)oClient["State"],
                    EndOfLeaseDate = (DateTime?)oVehicle["EndOfLeaseDate"] ?? DateTime.MinValue,
                    FinancialAssistApply = (bool?)oClient["Indigent"] ?? false,
                    VehicleId = (string)oVehicle["VIN"],
                    VehicleMake = (string)oMake?["Description"],
                    VehicleYear = (short?)oVehicle["VehYear"] ?? 0
                };
            }
        }

        public bool SaveColoradoServicingCompliance(ServicingComplianceDO record, int nJurID)
        {
            lock (S.Lock)
            {
                S.Table("COServicingCompliance").Where(r => (long?)r["VehicleId"] == record.VehicleId).ToList().ForEach(r => r.Remove());
                S.Add("COServicingCompliance", record);
                S.Save();
                return true;
            }
        }

        /// <summary>Stores what was sent; gives back the new record's detail and log ids.</summary>
        public bool InsertColoradoXmitRecord(long vehicleID, int recordType, string data, ref int taskRunDetailID, ref int taskRunLogID)
        {
            lock (S.Lock)
            {
                taskRunDetailID = (int)S.NextID("COXmitRecords", "DetailId");
                taskRunLogID = (int)S.NextID("COXmitRecords", "LogId", 1000);
                S.Add("COXmitRecords", new JObject { ["DetailId"] = taskRunDetailID, ["LogId"] = taskRunLogID, ["VehicleId"] = vehicleID,
                    ["RecordType"] = recordType, ["Data"] = data, ["Sent"] = DateTime.Now });
                S.Save();
                return true;
            }
        }

        public void UpdateColoradoXmitRecord(int taskRunDetailID, int taskRunLogID, bool isSuccess, string returnValue, string notes)
        {
            lock (S.Lock)
            {
                JObject oRecord = S.Rows("COXmitRecords").FirstOrDefault(r => (int?)r["DetailId"] == taskRunDetailID && (int?)r["LogId"] == taskRunLogID);
                if (oRecord == null) return;
                oRecord["Success"] = isSuccess;
                oRecord["ReturnValue"] = returnValue;
                oRecord["Notes"] = notes;
                S.Save();
            }
        }
    }
}
