using System;
using System.Collections.Generic;
using System.IO;
using Newtonsoft.Json;
using PlusCommon;

namespace LSA_DeviceCommon
{
    /// <summary>
    /// A downloaded event log as it is kept on disk: the service and client header, the unit's serials and
    /// the events (with their photos). On disk it is the JSON text encrypted by PlusCommon.cCrypt.
    /// </summary>
    [Serializable]
    public class cEventLogSerializable
    {
        public string FileName { get; set; }
        public PlusDomain.EventLogServiceID ServiceType { get; set; }
        public DateTimeOffset ServiceDate { get; set; }
        public DateTimeOffset NextServiceDate { get; set; }
        public int AppointmentID { get; set; }
        public int JurisdictionID { get; set; }
        /// <summary>The service location the log was taken at.</summary>
        public int LocationID { get; set; }
        public long ClientID { get; set; }
        public string ClientFirstName { get; set; }
        public string ClientMiddleName { get; set; }
        public string ClientLastName { get; set; }
        public byte[] ClientImage { get; set; }
        public long VehicleID { get; set; }
        public int Odometer { get; set; }
        public string HandsetSerialNumber { get; set; }
        public string HandsetFirmwareVersion { get; set; }
        public string RelaySerialNumber { get; set; }
        public string TechnicianName { get; set; }
        public string TechnicianNumber { get; set; }
        public string TechnicianComments { get; set; }
        public string ClientComments { get; set; }
        public bool Tampering { get; set; }
        public string TamperComments { get; set; }
        /// <summary>True for a log of a PAM (MMU) unit; its controller and sampler serials are then set.</summary>
        public bool isPamLog { get; set; }
        public string PAMV3ControllerSerialNumber { get; set; }
        public string PAMV3SamplerSerialNumber { get; set; }
        public List<SerializableEventLogDetailItem> Events { get; set; } = new List<SerializableEventLogDetailItem>();

        /// <summary>
        /// A copy of oEventLog's header: every field but the events and the client image (what a manifest keeps).
        /// ArgumentNullException (an ArgumentException) when oEventLog is null.
        /// </summary>
        public cEventLogSerializable GetEventlogHeader(cEventLogSerializable oEventLog)
        {
            if (oEventLog == null)
                throw new ArgumentNullException(nameof(oEventLog));
            cEventLogSerializable header = (cEventLogSerializable)oEventLog.MemberwiseClone();
            header.Events = new List<SerializableEventLogDetailItem>();
            header.ClientImage = null;
            return header;
        }

        /// <summary>Writes the log to the file, encrypted.</summary>
        public static void EncryptEventlog(cEventLogSerializable oEventLog, string sPath)
        {
            File.WriteAllText(sPath, cCrypt.Encrypt(JsonConvert.SerializeObject(oEventLog)));
        }

        /// <summary>Reads a log that EncryptEventlog wrote.</summary>
        public static cEventLogSerializable DecryptEventlog(string sPath)
        {
            return JsonConvert.DeserializeObject<cEventLogSerializable>(cCrypt.Decrypt(File.ReadAllText(sPath)));
        }
    }

    [Serializable]
    public class SerializableEventLogDetailItem
    {
        /// <summary>The event code (PlusDomain.EventLogCodeID).</summary>
        public int EventCode { get; set; }
        public double EventValue { get; set; }
        public DateTimeOffset EventDate { get; set; }
        public string EventDescription { get; set; }
        public SerializableEventLogDetailImage EventImage { get; set; }

        [JsonIgnore]
        public bool HasImage { get { return EventImage != null && EventImage.ImageData != null; } }
    }

    [Serializable]
    public class SerializableEventLogDetailImage
    {
        public byte[] ImageData { get; set; }
        /// <summary>The unit part that took the photo.</summary>
        public string Source { get; set; }

        public SerializableEventLogDetailImage() { }

        public SerializableEventLogDetailImage(byte[] imageData, string source)
        {
            ImageData = imageData;
            Source = source;
        }
    }
}
