using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace LSA_DeviceCommon
{
    /// <summary>
    /// An event log file opened for review or upload: its header fields and events, read from and written
    /// back to the encrypted file (cEventLogSerializable), photos put out as files.
    /// </summary>
    public class cEventlogFileDR
    {
        public string SerialNumber { get; set; }
        public string RelayNumber { get; set; }
        public string CameraSerial { get; set; }
        public string FirmwareVersion { get; set; }
        public long ClientID { get; set; }
        public string FirstName { get; set; }
        public string MiddleName { get; set; }
        public string LastName { get; set; }
        public long VehicleID { get; set; }
        public int Odometer { get; set; }
        public int LocationID { get; set; }
        public int EventLogServiceID { get; set; }
        public int ReportType { get; set; }
        public DateTime LogDownloadDT { get; set; }
        public string TechName { get; set; }
        public string TechNum { get; set; }
        public string TechComments { get; set; }
        public string ClientComments { get; set; }
        public bool Tampering { get; set; }
        public string TamperComments { get; set; }
        public string ClientPhotoFile { get; set; }
        public List<cEventlogFileDetailDR> EventLogDetails { get; set; } = new List<cEventlogFileDetailDR>();
        public int EventCount { get { return EventLogDetails.Count; } }

        private cEventLogSerializable m_oLog;

        public void InitEventlog()
        {
            foreach (var p in GetType().GetProperties())
                if (p.CanWrite)
                    p.SetValue(this, p.PropertyType == typeof(string) ? "" : p.PropertyType.IsValueType ? Activator.CreateInstance(p.PropertyType) : null);
            EventLogDetails = new List<cEventlogFileDetailDR>();
            m_oLog = null;
        }

        /// <summary>
        /// Reads the file; the client photo and the event photos are written into sPhotoDir as .bmp files.
        /// progress (may be null) gets the number of events read so far. False when the file cannot be read.
        /// </summary>
        public bool Read_EventLog(string sPath, string sPhotoDir, Action<int> progress = null)
        {
            InitEventlog();
            try
            {
                m_oLog = cEventLogSerializable.DecryptEventlog(sPath);
            }
            catch (Exception)
            {
                return false;
            }
            if (m_oLog == null)
                return false;
            SerialNumber = m_oLog.HandsetSerialNumber;
            RelayNumber = m_oLog.RelaySerialNumber;
            FirmwareVersion = m_oLog.HandsetFirmwareVersion;
            ClientID = m_oLog.ClientID;
            FirstName = m_oLog.ClientFirstName;
            LastName = m_oLog.ClientLastName;
            VehicleID = m_oLog.VehicleID;
            Odometer = m_oLog.Odometer;
            EventLogServiceID = (int)m_oLog.ServiceType;
            LogDownloadDT = m_oLog.ServiceDate.DateTime;
            TechName = m_oLog.TechnicianName;
            TechNum = m_oLog.TechnicianNumber;
            TechComments = m_oLog.TechnicianComments;
            ClientComments = m_oLog.ClientComments;
            Tampering = m_oLog.Tampering;
            TamperComments = m_oLog.TamperComments;
            if (!string.IsNullOrEmpty(sPhotoDir))
                Directory.CreateDirectory(sPhotoDir);
            if (m_oLog.ClientImage != null && !string.IsNullOrEmpty(sPhotoDir))
            {
                ClientPhotoFile = Path.Combine(sPhotoDir, ClientID + "_ClientImage.bmp");
                File.WriteAllBytes(ClientPhotoFile, m_oLog.ClientImage);
            }
            foreach (SerializableEventLogDetailItem item in m_oLog.Events ?? new List<SerializableEventLogDetailItem>())
            {
                cEventlogFileDetailDR detail = new cEventlogFileDetailDR
                {
                    EventCode = item.EventCode,
                    EventType = item.EventCode,
                    EventValue = item.EventValue,
                    EventTime = item.EventDate.DateTime,
                    EventDate = item.EventDate.DateTime,
                    EventDt = item.EventDate.DateTime
                };
                if (item.HasImage && !string.IsNullOrEmpty(sPhotoDir))
                {
                    detail.PhotoFile = Path.Combine(sPhotoDir, ClientID + "_" + EventLogDetails.Count + ".bmp");
                    File.WriteAllBytes(detail.PhotoFile, item.EventImage.ImageData);
                }
                EventLogDetails.Add(detail);
                progress?.Invoke(EventLogDetails.Count);
            }
            return true;
        }

        /// <summary>Writes the header fields into the file read last (or a new one) and saves it encrypted.</summary>
        public bool Write_EventLog(string sPath)
        {
            cEventLogSerializable log = m_oLog ?? new cEventLogSerializable();
            log.FileName = Path.GetFileName(sPath);
            log.HandsetSerialNumber = SerialNumber;
            log.RelaySerialNumber = RelayNumber;
            log.HandsetFirmwareVersion = FirmwareVersion;
            log.ClientID = ClientID;
            log.ClientFirstName = FirstName;
            log.ClientLastName = LastName;
            log.VehicleID = VehicleID;
            log.Odometer = Odometer;
            log.ServiceType = (PlusDomain.EventLogServiceID)EventLogServiceID;
            log.TechnicianName = TechName;
            log.TechnicianNumber = TechNum;
            log.TechnicianComments = TechComments;
            log.ClientComments = ClientComments;
            log.Tampering = Tampering;
            log.TamperComments = TamperComments;
            if (m_oLog == null)
                log.Events = EventLogDetails.Select(d => new SerializableEventLogDetailItem { EventCode = d.EventCode, EventValue = d.EventValue, EventDate = d.EventTime }).ToList();
            try
            {
                cEventLogSerializable.EncryptEventlog(log, sPath);
            }
            catch (Exception)
            {
                return false;
            }
            m_oLog = log;
            return true;
        }
    }

    public class cEventlogFileDetailDR
    {
        public int EventCode { get; set; }
        public int EventType { get; set; }
        /// <summary>The event's reading (BrAC ...); -1 when it has none.</summary>
        public double EventValue { get; set; }
        public DateTime EventTime { get; set; }
        public DateTime EventDate { get; set; }
        public DateTime EventDt { get; set; }
        public string PhotoFile { get; set; }
    }
}
