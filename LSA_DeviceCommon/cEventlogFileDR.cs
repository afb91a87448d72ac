/*
 * Holds one event log file in editable form. Read_EventLog decrypts the file through
 * cEventLogSerializable, copies its header into the flat properties, turns each event into a
 * detail object and writes any photos out as .bmp files. The decrypted log is kept in m_oLog, so
 * Write_EventLog can put the edited header fields back into it and save the whole log, events and
 * photos included, encrypted again. A derived log supplies its own detail class by overriding
 * NewDetail, which both the reader and the copy overload call.
 */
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
        /// <summary>
        /// The service date's clock time, since DateTimeOffset.DateTime drops the offset;
        /// Write_EventLog does not write it back, so the file keeps its ServiceDate.
        /// </summary>
        public DateTime LogDownloadDT { get; set; }
        /// <summary>Next service date written into the log file (the file's NextServiceDate).</summary>
        public DateTime ServiceDT { get; set; }
        public string TechName { get; set; }
        public string TechNum { get; set; }
        public string TechComments { get; set; }
        public string ClientComments { get; set; }
        public bool Tampering { get; set; }
        public string TamperComments { get; set; }
        /// <summary>
        /// Full path of the client photo written by Read_EventLog; stays empty when the log has no
        /// client image or no photo folder was given.
        /// </summary>
        public string ClientPhotoFile { get; set; }
        public List<cEventlogFileDetailDR> EventLogDetails { get; set; } = new List<cEventlogFileDetailDR>();
        public int EventCount { get { return EventLogDetails.Count; } }

        /// <summary>
        /// The log last read or written. Write_EventLog changes this object in place, so fields the
        /// flat properties don't cover (service date, appointment, jurisdiction, images, PAM
        /// serials, the events) survive a read, edit and write.
        /// </summary>
        private cEventLogSerializable m_oLog;

        /// <summary>A new, empty event of the detail class this log holds (a derived log holds its own derived class).</summary>
        public virtual cEventlogFileDetailDR NewDetail()
        {
            return new cEventlogFileDetailDR();
        }

        /// <summary>A new event of this log's detail class with the fields of oFrom.</summary>
        public cEventlogFileDetailDR NewDetail(cEventlogFileDetailDR oFrom)
        {
            // NewDetail() is virtual, so the copy is of this log's detail class; only the seven
            // base fields are copied, and any field a derived detail adds keeps its default.
            cEventlogFileDetailDR d = NewDetail();
            d.EventCode = oFrom.EventCode;
            d.EventType = oFrom.EventType;
            d.EventValue = oFrom.EventValue;
            d.EventTime = oFrom.EventTime;
            d.EventDate = oFrom.EventDate;
            d.EventDt = oFrom.EventDt;
            d.PhotoFile = oFrom.PhotoFile;
            return d;
        }

        public void InitEventlog()
        {
            // GetType() is the runtime type, so a derived log's properties are reset too: strings
            // to "", value types to their default (0, false, DateTime.MinValue), other types to
            // null; read-only EventCount is skipped.
            foreach (var p in GetType().GetProperties())
                if (p.CanWrite)
                    p.SetValue(this, p.PropertyType == typeof(string) ? "" : p.PropertyType.IsValueType ? Activator.CreateInstance(p.PropertyType) : null);
            // The loop above set the list to null, so a new one is needed before events can be
            // added.
            EventLogDetails = new List<cEventlogFileDetailDR>();
            // Dropping the cached log makes a later Write_EventLog build a fresh file instead of
            // updating the previous one.
            m_oLog = null;
        }

        /// <summary>
        /// Reads the file; the event photos are written into sPhotoDir and the client photo into sClientPhotoDir
        /// (null or empty: sPhotoDir) as .bmp files. progress (may be null) gets the number of events read so far.
        /// False when the file cannot be read.
        /// </summary>
        public bool Read_EventLog(string sPath, string sPhotoDir, string sClientPhotoDir = null, Action<int> progress = null)
        {
            // Clearing first means a failed read leaves an empty object and no cached log, not the
            // previous file's data.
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
            MiddleName = m_oLog.ClientMiddleName;
            LastName = m_oLog.ClientLastName;
            VehicleID = m_oLog.VehicleID;
            Odometer = m_oLog.Odometer;
            LocationID = m_oLog.LocationID;
            EventLogServiceID = (int)m_oLog.ServiceType;
            LogDownloadDT = m_oLog.ServiceDate.DateTime;
            ServiceDT = m_oLog.NextServiceDate.DateTime;
            TechName = m_oLog.TechnicianName;
            TechNum = m_oLog.TechnicianNumber;
            TechComments = m_oLog.TechnicianComments;
            ClientComments = m_oLog.ClientComments;
            Tampering = m_oLog.Tampering;
            TamperComments = m_oLog.TamperComments;
            if (!string.IsNullOrEmpty(sPhotoDir))
                Directory.CreateDirectory(sPhotoDir);
            // The client photo falls back to the event photo folder; when both are empty no client
            // photo is written.
            string sClientDir = string.IsNullOrEmpty(sClientPhotoDir) ? sPhotoDir : sClientPhotoDir;
            if (m_oLog.ClientImage != null && !string.IsNullOrEmpty(sClientDir))
            {
                Directory.CreateDirectory(sClientDir);
                ClientPhotoFile = Path.Combine(sClientDir, ClientID + "_ClientImage.bmp");
                File.WriteAllBytes(ClientPhotoFile, m_oLog.ClientImage);
            }
            foreach (SerializableEventLogDetailItem item in m_oLog.Events ?? new List<SerializableEventLogDetailItem>())
            {
                cEventlogFileDetailDR detail = NewDetail();
                detail.EventCode = item.EventCode;
                // EventType gets the event code as well, and all three date fields get the same
                // clock time.
                detail.EventType = item.EventCode;
                detail.EventValue = item.EventValue;
                detail.EventTime = item.EventDate.DateTime;
                detail.EventDate = item.EventDate.DateTime;
                detail.EventDt = item.EventDate.DateTime;
                if (item.HasImage && !string.IsNullOrEmpty(sPhotoDir))
                {
                    // Count is taken before the Add, so the name carries the event's zero-based
                    // position among all events, not among photos: for client 42 the third event
                    // becomes 42_2.bmp. Reading another log of the same client overwrites these
                    // files.
                    detail.PhotoFile = Path.Combine(sPhotoDir, ClientID + "_" + EventLogDetails.Count + ".bmp");
                    File.WriteAllBytes(detail.PhotoFile, item.EventImage.ImageData);
                }
                EventLogDetails.Add(detail);
                // Called after the Add, so progress gets 1 for the first event and the event total
                // for the last.
                progress?.Invoke(EventLogDetails.Count);
            }
            return true;
        }

        /// <summary>Writes the header fields into the file read last (or a new one) and saves it encrypted.</summary>
        public bool Write_EventLog(string sPath)
        {
            // Reusing the log read last keeps its events, photos and unmapped fields; only the
            // header fields below are replaced.
            cEventLogSerializable log = m_oLog ?? new cEventLogSerializable();
            log.FileName = Path.GetFileName(sPath);
            log.HandsetSerialNumber = SerialNumber;
            log.RelaySerialNumber = RelayNumber;
            log.HandsetFirmwareVersion = FirmwareVersion;
            log.ClientID = ClientID;
            log.ClientFirstName = FirstName;
            log.ClientMiddleName = MiddleName;
            log.ClientLastName = LastName;
            log.VehicleID = VehicleID;
            log.Odometer = Odometer;
            log.LocationID = LocationID;
            log.ServiceType = (PlusDomain.EventLogServiceID)EventLogServiceID;
            // A ServiceDT of DateTime.MinValue, as InitEventlog leaves it, keeps the next service
            // date already in the log.
            if (ServiceDT != DateTime.MinValue)
                log.NextServiceDate = ServiceDT;
            log.TechnicianName = TechName;
            log.TechnicianNumber = TechNum;
            log.TechnicianComments = TechComments;
            log.ClientComments = ClientComments;
            log.Tampering = Tampering;
            log.TamperComments = TamperComments;
            // Events are built from EventLogDetails only for a log that was never read; after a
            // read the file's own events are saved and changes to EventLogDetails are not.
            // EventTime becomes a DateTimeOffset by implicit conversion, and no photos are
            // written.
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
            // Set only after the file is saved, so a freshly built log becomes the cached one only
            // once it is on disk.
            m_oLog = log;
            return true;
        }
    }

    /// <summary>
    /// One event as the review forms use it; Read_EventLog fills EventTime, EventDate and EventDt
    /// with the same value, while Write_EventLog reads only EventTime.
    /// </summary>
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
