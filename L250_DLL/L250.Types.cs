/*
 * Defines the nested event-argument, device-information and image types of the L250 class, with
 * helpers that write log output and pick packet layouts by firmware version. Each event-argument
 * class carries one result or a few values from an operation such as a log download, a firmware,
 * waveform or bootloader upload, or a calibration step. RecievePacketMonitor lets one thread arm a
 * wait for a packet type, optionally from one source device. The receive path reports each
 * incoming packet through SetPacketReceived, which stores the match and wakes the waiter. Image250
 * fills its fields either from a fixed trailer at the end of the image bytes or from EXIF property
 * items, and VersionToLayoutLength maps a firmware version to a structure layout number and
 * expected length.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Reflection;
using System.Threading;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;
using FTD2XX_NET;
using Newtonsoft.Json;

namespace L250_DLL
{
    public partial class L250
    {

        /*
         *
         ***************************************
         * 
         * Enums/Classes
         * 
         ***************************************
         * 
         */
        #region L250ENUMS
        #region Log_File
        public class WriteLLFArgs : EventArgs
        {
            /// <summary>
            /// Text of one log line; Log raises the event with the same string it writes to the
            /// console.
            /// </summary>
            public string sMessage = string.Empty;
            public WriteLLFArgs(string msg) { sMessage = msg; }

        }
        #endregion
        #region Log_Download

        /// <summary>
        /// Carries the outcome of a log download to subscribers of the matching event.
        /// </summary>
        public class LogDownloadArgs : EventArgs
        {
            public LogDownloadResults result;
            public LogDownloadArgs(LogDownloadResults res) { result = res; }

        }
        #endregion

        #region Firmware_Upload
        /// <summary>
        /// Carries the outcome of a firmware upload to event subscribers.
        /// </summary>
        public class FwUploadArgs : EventArgs
        {
            public FwUploadResults result;
            public FwUploadArgs(FwUploadResults res) { result = res; }

        }
        #endregion

        #region Waveform_Upload

        /// <summary>
        /// Carries the outcome of a waveform file upload to event subscribers.
        /// </summary>
        public class WaveFileUploadArgs : EventArgs
        {
            public WaveFileUploadResults result;
            public WaveFileUploadArgs(WaveFileUploadResults res) { result = res; }

        }


        #endregion

        #region Bootloader_Upload

        /// <summary>
        /// Carries the outcome of a bootloader upload to event subscribers.
        /// </summary>
        public class BootUploadArgs : EventArgs
        {
            public BootUploadResults result;
            public BootUploadArgs(BootUploadResults res) { result = res; }

        }


        #endregion

        /// <summary>
        /// Snapshot of one device's connection state, serial and firmware version; a new instance
        /// reports not connected with serial -1 and empty strings.
        /// </summary>
        public class DeviceInfo
        {
            public bool isConnected { get; set; }
            public int serial { get; set; }
            public string serialString { get; set; }
            public int firmwareVersion { get; set; }
            public string firmwareVersionString { get; set; }
            public bool isBootloader { get; set; }

            /// <summary>
            /// Not set by the constructor, so it starts at the bool default of false.
            /// </summary>
            public bool isBootUpdater { get; set; }

            public DeviceInfo()
            {
                isConnected = false;
                serial = -1;
                serialString = "";
                firmwareVersion = 0;
                firmwareVersionString = "";
                isBootloader = false;
            }
            /// <summary>
            /// Property list cached per instance, so reflection runs only on the first ToString
            /// call.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;
            /// <summary>
            /// Writes one "Name: value" line per public property, including lastPacketRx, in the
            /// order reflection returns them; a null value prints as "(null)".
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                }

                return sb.ToString();
            }

            /// <summary>
            /// Not set by the constructor, so it holds DateTime.MinValue until assigned.
            /// </summary>
            public DateTime lastPacketRx { get; set; }
        }

        /// <summary>
        /// The constructor sets only the result; confirmationBrac stays 0 unless the raiser assigns
        /// it after construction.
        /// </summary>
        public class CalibrationCompleteArgs : EventArgs
        {
            public CalibrationResults result;
            public float confirmationBrac;
            public CalibrationCompleteArgs(CalibrationResults res) { result = res; }

        }

        /// <summary>
        /// Carries the remaining time count reported while a calibration waits to start its test.
        /// </summary>
        public class CalTimeUntilTestArgs : EventArgs
        {
            public uint timeUntilTest;
            public CalTimeUntilTestArgs(uint time) { timeUntilTest = time; }
        }

        /// <summary>
        /// The flag defaults to false when the argument is omitted.
        /// </summary>
        public class CalBlowDryGasArgs : EventArgs
        {
            public bool manualBlowRequired;
            public CalBlowDryGasArgs(bool manualBlow = false) { manualBlowRequired = manualBlow; }
        }

        /// <summary>
        /// Bundles everything known at the end of one calibration blow: the blow record, the fc
        /// analysis, the gain setting used, whether the test was aborted, and the last event seen.
        /// </summary>
        public class CalBlowCompleteArgs : EventArgs
        {
            public Protocol.Blow blow;
            public Protocol.FcAnalysis fc;
            public int fcGainSetting;
            public bool testAborted;
            public Protocol.Events lastEvent;
            public CalBlowCompleteArgs(Protocol.Blow bl, Protocol.FcAnalysis f, 
                int gain, bool aborted, Protocol.Events evt) { 
                blow = bl;
                fc = f;
                fcGainSetting = gain;
                testAborted = aborted;
                lastEvent = evt;
            }

            /// <summary>
            /// Produces the gain line, then the blow text, then the fc text, separated by newlines;
            /// blow and fc must be non-null or the ToString calls throw.
            /// </summary>
            public override string ToString()
            {
                return "Gain: " + fcGainSetting.ToString() + Environment.NewLine
                    + blow.ToString() + Environment.NewLine
                    + fc.ToString();
            }
        }

        /// <summary>
        /// Keeps one slot per packet type, indexed by the PacketType value: a received flag, an
        /// armed flag, a device filter, a stored packet and an AutoResetEvent. A caller arms a slot
        /// with SetDesiredPacket or WaitForDesiredPacket. The receive path then passes every packet
        /// to SetPacketReceived, which stores the first match, disarms the slot and signals it.
        /// RetrieveDesiredPacket hands that packet out once.
        /// </summary>
        private class RecievePacketMonitor
        {
            /// <summary>
            /// Carries the preamble of the packet that satisfied an armed wait.
            /// </summary>
            public class PacketRxArgs : EventArgs {
                public Protocol.PacketPreamble preamble;
                public PacketRxArgs(Protocol.PacketPreamble prmbl)
                    {
                    preamble = prmbl;
                    }
            }
            public delegate void DesiredPacketRecievedHandler(object sender, PacketRxArgs e);
            public event DesiredPacketRecievedHandler DesiredPacketRx ;
                        /// <summary>
                        /// Copies the delegate to a local first, so a handler that unsubscribes
                        /// between the null test and the call cannot cause a null invocation;
                        /// handlers run on the thread that called SetPacketReceived.
                        /// </summary>
                        protected void OnDesiredPacketRecieved (PacketRxArgs e)
            {
                DesiredPacketRecievedHandler handler = DesiredPacketRx;
                if (handler != null)
                {
                    handler(this, e);
                }
            }

            /// <summary>
            /// Sizes every per-type array; a PacketType whose integer value is 103 or more indexes
            /// past the end and throws IndexOutOfRangeException.
            /// </summary>
            private readonly int _typeCount; //Number of defined PacketTypes
            /// <summary>
            /// Set by any packet of the type, wanted or not, and cleared only when the slot is
            /// armed again.
            /// </summary>
            private bool[] rxPackets;
            /// <summary>
            /// True while a wait for the type is armed; cleared by the first matching packet.
            /// </summary>
            private bool[] desiredPackets;
            /// <summary>
            /// PRO_NULL_DEVICE here, the default, accepts a packet from any source.
            /// </summary>
            private Protocol.DeviceType[] desiredDevice;
            /// <summary>
            /// Holds the matched packet until RetrieveDesiredPacket takes it; null when nothing is
            /// waiting to be collected.
            /// </summary>
            private Protocol.GenericPkt[] desiredPkts; //Array location matches PacketType enum value
            /// <summary>
            /// Each Set releases at most one waiting thread and the event then resets itself.
            /// </summary>
            private readonly AutoResetEvent[] _typeEvents; //Array location matches PacketType enum value
            /// <summary>
            /// Guards the four state arrays; the events and the subscriber callback are used
            /// outside it.
            /// </summary>
            private readonly object _lock = new Object();


            public RecievePacketMonitor()
            {
                 _typeCount = 103; //Number of defined PacketTypes

                 // Initialize the  variables and AutoResetEvents for each defined packet type; false indicates a non-signaled state
                 rxPackets = new bool[_typeCount];
                 desiredPackets = new bool[_typeCount];
                 desiredDevice = new Protocol.DeviceType[_typeCount];
                 desiredPkts = new Protocol.GenericPkt[_typeCount];
                 _typeEvents = new AutoResetEvent[_typeCount];
                 // Every event starts non-signalled, so no wait succeeds before a matching packet
                 // arrives.
                 for (int j = 0; j < _typeCount; j++)
                 {
                     _typeEvents[j] = new AutoResetEvent(false);
                 }
            }

             //Specify the packet type to look for, optionally specifying the source device
            public void SetDesiredPacket(Protocol.PacketType pktType, Protocol.DeviceType device = Protocol.DeviceType.PRO_NULL_DEVICE)
            {
                // Arming clears the received flag, any stored packet and a stale signal, all under
                // the lock. Only a packet reported after this call can satisfy the new wait.
                int typeIndex = (int)pktType;
                lock (_lock)
                {
                    rxPackets[typeIndex] = false;
                    desiredPackets[typeIndex] = true;
                    desiredDevice[typeIndex] = device;
                    desiredPkts[typeIndex] = null;
                    _typeEvents[typeIndex].Reset();
                }
            }


             //Wait for desired packet, optionally specifying the source device, timeout in ms
            public Protocol.GenericPkt WaitForDesiredPacket(Protocol.PacketType pktType, Protocol.DeviceType device, int timeoutMs)
            {
                // Arms the slot and then blocks. On timeout it returns null; Timeout.Infinite (-1)
                // waits with no limit, as WaitOne allows.
                SetDesiredPacket(pktType, device);
                // WaitOne returns false when timeoutMs elapses without a Set.
                if (!_typeEvents[(int)pktType].WaitOne(timeoutMs))
                {
                    return null;
                }
                // Returns null if another RetrieveDesiredPacket call emptied the slot after the
                // signal.
                return RetrieveDesiredPacket(pktType);
            }


           //passes packet to relevant AutorReset event handler and stores packet within the corresponding desired packet object
            public bool SetPacketReceived(ref Protocol.GenericPkt pkt)
            {
                // The packet's own type in its preamble picks the slot, so the preamble must
                // already be parsed and the type value must lie below _typeCount.
                int typeIndex = (int)pkt.pktPreamble.pktType;
                Protocol.PacketPreamble prmbl = pkt.pktPreamble;
                bool desiredPktGoodRx = false;

                lock (_lock)
                {
                    // Marks the type as seen even when no wait is armed; DesiredPacketRecieved
                    // reads this flag.
                    rxPackets[typeIndex] = true;
                    // desiredDevice is set to the source of a received packet only after the match
                    // test and only when no wait is still armed, so a device filter set through
                    // SetDesiredPacket limits which packet is accepted.
                    if (desiredPackets[typeIndex]) //check if we are looking for this packet
                    {
                        // Accepts the packet if its source equals the requested device, or if the
                        // request named no device.
                        if (
                            (prmbl.sourceDevice == desiredDevice[typeIndex])
                            || (desiredDevice[typeIndex] == Protocol.DeviceType.PRO_NULL_DEVICE))
                        {
                            // Disarming stops a second packet of the same type from replacing the
                            // stored one before the waiter collects it.
                            desiredPackets[typeIndex] = false;
                            // Keeps a new GenericPkt built from the incoming packet, so the
                            // caller's pkt is not stored in the slot itself.
                            desiredPkts[typeIndex] = new Protocol.GenericPkt(pkt);
                            desiredPktGoodRx = true;
                        }
                    }
                    if (!desiredPackets[typeIndex])
                    {
                        desiredDevice[typeIndex] = prmbl.sourceDevice;
                    }
                }
                // The signal comes first, then the handlers run; a waiter may already be
                // collecting the packet while subscribers are still called. Handlers also run
                // without holding the lock, so slow handlers do not block other threads that use
                // the monitor.
                if( desiredPktGoodRx) //Setting event outside the lock
                {
                    _typeEvents[typeIndex].Set();
                    OnDesiredPacketRecieved(new PacketRxArgs(prmbl));
                }
                // True only when this packet satisfied an armed wait; packets nobody asked for
                // return false.
                return desiredPktGoodRx;
            }

            /// <summary>
            /// Reports whether any packet of the type has arrived since the slot was last armed. If
            /// the slot was never armed, it reports whether one has arrived since construction.
            /// Because rxPackets is set even for unmatched packets, this can be true while
            /// RetrieveDesiredPacket still returns null.
            /// </summary>
            public bool DesiredPacketRecieved(Protocol.PacketType pktType, Protocol.DeviceType device = Protocol.DeviceType.PRO_NULL_DEVICE)
            {
                int typeIndex = (int)pktType;
                lock (_lock)
                {
                    // SetPacketReceived records the source device of a packet received while no
                    // wait is armed, so this checks the device of that packet; while a wait is
                    // armed it holds the requested device. PRO_NULL_DEVICE matches any source.
                    if ((rxPackets[typeIndex]) && ((device == desiredDevice[typeIndex]) || (device == Protocol.DeviceType.PRO_NULL_DEVICE)))
                    {
                        return true;
                    }
                }
                return false;
            }

            /// <summary>
            /// Take-once read: returns a new packet built from the stored one and empties the slot,
            /// so a second call returns null until another match arrives.
            /// </summary>
            public Protocol.GenericPkt RetrieveDesiredPacket(Protocol.PacketType pktType)
            {
                int typeIndex = (int)pktType;
                lock (_lock)
                {
                    Protocol.GenericPkt pkt = desiredPkts[typeIndex];
                    if (pkt == null)
                    {
                        return null;
                    }
                    desiredPkts[typeIndex] = null;
                    return new Protocol.GenericPkt(pkt);
                }
            }

            /// <summary>
            /// The class does not implement IDisposable, so this must be called explicitly.
            /// Afterwards, arming or waiting on the instance throws ObjectDisposedException from
            /// the disposed events.
            /// </summary>
            public void Dispose()
            {
                // This must be done after all threads terminated.
                for (int i = 0; i < _typeCount; i++)
                {
                    _typeEvents[i]?.Dispose();
                }
            }
        }


        //The Image250 class has methods for parsing the 250's EXIF or non-standard .dgi (image) file data.
        //This represents the current MET250 .dgi file structure. 
        public class Image250
        {
            /// <summary>
            /// Property item ids looked up by ParseExifData through Image.GetPropertyItem; a
            /// missing id throws and ends that parse.
            /// </summary>
            const int TITLE_ID = 0x010E;
            const int MODEL_ID = 0x0110;
            const int FW_ID = 0x0131;
            const int EVENT_DATE_ID = 0x0132;
            const int ARTIST_ID = 0x013B;
            const int COPYRIGHT_ID = 0x8298;
            const int GPS_LAT_REF_ID = 0x0001;
            const int GPS_LAT = 0x0002;
            const int GPS_LONG_REF = 0x0003;
            const int GPS_LONG = 0x0004;
            const int GPS_SAT_ID = 0x0008;
            const int GPS_FIX_ID = 0x000A;
            const int EVENT_ID = 0x001B;
            const int EVENT_REF_NUM_ID = 0x001C;
            const int IMAGE_CAPT_DATE_ID = 0x001D;
            const int IMAGE_CAPT_TIME_ID = 0x0007;

            /// <summary>
            /// Cached per instance, as in DeviceInfo.ToString.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;

            /// <summary>
            /// Lists every public property; imageData prints only its type name, and the nested
            /// date, event and GPS objects print through their own ToString.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                }

                return sb.ToString();
            }

            public string imageName { get; set; }
            public Protocol.DateTime250 captureTime { get; set; }
            public Protocol.DateTime250 localTime { get; set; }
            public Protocol.Event imageEvent { get; set; }
            public Protocol.GpsData gpsData { get; set; }
            public uint handsetSerial { get; set; }
            public uint relaySerial { get; set; }
            public uint cameraSerial { get; set; }
            public uint mmuSerial { get; set; }
            public string cameraFirmwareVersion { get; set; }
            public string modelName { get; set; }
            public string copyright { get; set; }
            public byte[] imageData { get; set; }

            /// <summary>
            /// Allocates a zeroed buffer of imageSize bytes for the caller to fill before calling
            /// ParseMetaData or ParseExifData. The "N/A" and "Unknown" defaults remain for any
            /// field a parse does not reach.
            /// </summary>
            public Image250(int imageSize)
            {
                captureTime = new Protocol.DateTime250();
                localTime = new Protocol.DateTime250();
                imageEvent = new Protocol.Event();
                gpsData = new Protocol.GpsData();
                imageData = new byte[imageSize];              
                cameraSerial = mmuSerial = relaySerial = handsetSerial = 0;
                cameraFirmwareVersion = "N/A";
                modelName = "N/A";
                copyright = "N/A";
                imageName = "Unknown";
            }



          /// <summary>
          /// Reads the 75-byte trailer that ends at imgLength. Worked example with imgLength 10000:
          /// the start is 10000 - 75 = 9925, the name fills 9925-9945, the event begins at 9946,
          /// GPS at 9962 and local time at 9994, ending at 10000. imgLength must be at least 75 and
          /// no larger than imageData.Length, or GetString throws for the out-of-range offset.
          /// </summary>
          public void ParseMetaData(int imgLength)
            {



                // Images are transferred in .jpg format
                // The last 75 bytes of the .jpg data is extended meta data consisting of the following:
                // Image Name in UTF-8 format, 21 bytes long
                // Event Structure, 16 bytes long
                // GPS Structure, 32 bytes long
                // Local time of Event Structure, 6 bytes long


                int iImageNameLength = 21;
                int iEventLength = 16;
                int iGPSLength = 32;
                int iLocalTimeLength = 6;
                int metaDataStart = imgLength - (iImageNameLength + iEventLength + iGPSLength + iLocalTimeLength);
                // The name field is always 21 bytes wide; shorter names are padded with NUL bytes,
                // which TrimEnd strips.
                imageName = Encoding.UTF8.GetString(imageData, metaDataStart, iImageNameLength).TrimEnd('\0');
                metaDataStart += iImageNameLength;


                // Each Parse receives the offset by ref and the next one starts where it leaves
                // off, so the event, GPS, local-time order must match the trailer layout.
                imageEvent.Parse(imageData, ref metaDataStart);

                gpsData.Parse(imageData, ref metaDataStart);


                localTime.Parse(imageData, ref metaDataStart);
                
}

        /// <summary>
        /// Decodes imageData as an image and copies EXIF property items into the fields in a fixed
        /// order. Any exception silently ends the parse: a missing tag, a short or non-numeric
        /// string, or bytes that are not an image. Fields already assigned keep their new values
        /// and later fields keep their old ones.
        /// </summary>
        public void ParseExifData()
            {
                PropertyItem pi;
                string pValue;
                bool StringIsSouth = false;
                try
                {
                    //Parsing the image data as an EXIF structure
                    Image image = Image.FromStream(new MemoryStream(imageData));

                    // Camera model
                    pi = image.GetPropertyItem(MODEL_ID);
                    modelName = System.Text.Encoding.UTF8.GetString(pi.Value).TrimEnd('\0');

                    pi = image.GetPropertyItem(COPYRIGHT_ID);
                    copyright = System.Text.Encoding.UTF8.GetString(pi.Value).TrimEnd('\0');

                    // camera firmware version
                    pi = image.GetPropertyItem(FW_ID);
                    cameraFirmwareVersion = System.Text.Encoding.UTF8.GetString(pi.Value).TrimEnd('\0');

                    // Event Date/Time
                    pi = image.GetPropertyItem(EVENT_DATE_ID);
                    // The date text is read by fixed positions: characters 2-3 give the two-digit
                    // year, 5-6 month, 8-9 day, 11-12 hour, 14-15 minute and 17-18 second. This
                    // matches the "YYYY:MM:DD HH:MM:SS" form.
                    pValue = System.Text.Encoding.ASCII.GetString(pi.Value).TrimEnd('\0');
                    imageEvent.dateTime.year = Convert.ToByte(pValue.Substring(2, 2));
                    imageEvent.dateTime.month = Convert.ToByte(pValue.Substring(5, 2));
                    imageEvent.dateTime.day = Convert.ToByte(pValue.Substring(8, 2));
                    imageEvent.dateTime.hour = Convert.ToByte(pValue.Substring(11, 2));
                    imageEvent.dateTime.minute = Convert.ToByte(pValue.Substring(14, 2));
                    imageEvent.dateTime.second = Convert.ToByte(pValue.Substring(17, 2));

                    // Event
                    //lower short has the event ID
                    //upper short has details
                    pi = image.GetPropertyItem(EVENT_ID);
                    // BitConverter uses machine byte order. On a little-endian machine, offset 2
                    // is the upper 16 bits of the tag value, taken here as the event id, and
                    // offset 0 is the lower 16 bits, taken as details.
                    imageEvent.eventId = (Protocol.Events)BitConverter.ToUInt16(pi.Value, 2);
                    imageEvent.details = BitConverter.ToUInt16(pi.Value, 0);
                    // GetSourceDevice runs on the raw values before UnMaskEvent replaces eventId,
                    // and ExtractDetails runs last, so each step sees the fields left by the one
                    // before it.
                    imageEvent.sourceDevice = imageEvent.GetSourceDevice();
                    imageEvent.eventId = imageEvent.UnMaskEvent();
                    imageEvent.details = imageEvent.ExtractDetails();

                    // reference number
                    pi = image.GetPropertyItem(EVENT_REF_NUM_ID);
                    imageEvent.referenceNumber = BitConverter.ToUInt32(pi.Value, 0);
                    // Serials are zeroed before the artist tag is read, so a device missing from
                    // the tag reads as 0 rather than keeping a value from an earlier parse.
                    handsetSerial = 0;
                    relaySerial = 0;
                    cameraSerial = 0;
                    mmuSerial = 0;
                    // Serials
                    pi = image.GetPropertyItem(ARTIST_ID);
                    pValue = System.Text.Encoding.ASCII.GetString(pi.Value).TrimEnd('\0');
                    if (pValue != null)
                    {
                        // Tokens are split on single spaces, and each token's first two characters
                        // choose the device. For example, "FK123 CA45" sets handsetSerial to 123
                        // and cameraSerial to 45.
                        string[] serials = pValue.Split(' ');

                        // A token shorter than two characters, such as the empty token from a
                        // double space, or digits that do not convert, stops the remaining tokens
                        // here. Serials already read are kept and the parse continues with the
                        // title.
                        try
                        {
                            foreach (string s in serials)
                            {
                                //remove leftover letters
                                string digits = System.Text.RegularExpressions.Regex.Replace(s, "[A-Za-z]", "");
                                // Tokens with an unrecognised prefix are skipped.
                                switch (s.Substring(0, 2))
                                {
                                    case "FK":
                                        handsetSerial = Convert.ToUInt32(digits);
                                        break;
                                    case "RE":
                                        relaySerial = Convert.ToUInt32(digits);
                                        break;
                                    case "CA":
                                        cameraSerial = Convert.ToUInt32(digits);
                                        break;
                                    case "MU":
                                        mmuSerial = Convert.ToUInt32(digits);
                                        break;
                                    default:
                                        break;
                                }
                            }
                        }
                        catch (Exception) {
                        }
                    }

                    //image name  
                    pi = image.GetPropertyItem(TITLE_ID);
                    // The title tag replaces any name set earlier, for example by ParseMetaData.
                    imageName = System.Text.Encoding.ASCII.GetString(pi.Value).TrimEnd('\0');


                    // Image Capture Date
                    pi = image.GetPropertyItem(IMAGE_CAPT_DATE_ID);
                    pValue = System.Text.Encoding.ASCII.GetString(pi.Value).TrimEnd('\0');
                    // Uses the same character positions as the event date, but this tag supplies
                    // only year, month and day.
                    captureTime.year = Convert.ToByte(pValue.Substring(2, 2));
                    captureTime.month = Convert.ToByte(pValue.Substring(5, 2));
                    captureTime.day = Convert.ToByte(pValue.Substring(8, 2));

                    pi = image.GetPropertyItem(IMAGE_CAPT_TIME_ID);
                    // The time tag holds three EXIF rationals of 8 bytes each. Bytes 0, 8 and 16
                    // are the low bytes of the three numerators on a little-endian machine, and
                    // the denominators are not read. The values are right when each numerator fits
                    // in one byte and its denominator is 1.
                    captureTime.hour = pi.Value[0];
                    captureTime.minute = pi.Value[8];
                    captureTime.second = pi.Value[16];

                    // GPS
                    pi = image.GetPropertyItem(GPS_FIX_ID);
                    pValue = System.Text.Encoding.ASCII.GetString(pi.Value).TrimEnd('\0');
                    // The whole trimmed text must be a number from 0 to 255, or the conversion
                    // throws and ends the parse.
                    gpsData.fix = Convert.ToByte(pValue);

                    pi = image.GetPropertyItem(GPS_SAT_ID);
                    pValue = System.Text.Encoding.ASCII.GetString(pi.Value).TrimEnd('\0');
                    // The satellite count is taken from characters 22-23 of the tag text; shorter
                    // text throws, and latitude and longitude are then not read.
                    gpsData.numberOfSatellites = Convert.ToByte(pValue.Substring(22, 2));

                    // Latitude
                    pi = image.GetPropertyItem(GPS_LAT_REF_ID);
                    pValue = System.Text.Encoding.ASCII.GetString(pi.Value).TrimEnd('\0');

                    // Any "S" in the reference text marks the latitude as south.
                    if (pValue.Contains("S"))
                    {
                        StringIsSouth = true;
                    }

                 
                    //Hours
                    pi = image.GetPropertyItem(GPS_LAT);
                    // The latitude tag holds three numerator/denominator pairs at offsets 0/4,
                    // 8/12 and 16/20, for whole units, minutes and seconds. A zero denominator
                    // makes that part 0 instead of dividing by zero.
                    uint val_Lat = BitConverter.ToUInt32(pi.Value, 0);
                    uint val_LatUSB = BitConverter.ToUInt32(pi.Value, 4);

                    double fVal_LatHr = 0;
                    if (0 != val_LatUSB)
                    {
                        fVal_LatHr = (double)val_Lat / val_LatUSB;
                    }

                    //Minutes
                    val_Lat = BitConverter.ToUInt32(pi.Value, 8);
                    val_LatUSB = BitConverter.ToUInt32(pi.Value, 12);

                    double fVal_LatMin = 0;
                    if (0 != val_LatUSB)
                    {
                        fVal_LatMin = (double)val_Lat / val_LatUSB;
                    }

                    //Seconds
                    val_Lat = BitConverter.ToUInt32(pi.Value, 16);
                    val_LatUSB = BitConverter.ToUInt32(pi.Value, 20);

                    double fVal_LatSec = 0;
                    if (0 != val_LatUSB)
                    {
                        fVal_LatSec = (double)val_Lat / val_LatUSB;
                    }

                    // Worked example: 12/1, 30/1 and 0/1 give temp = 30/60 + 0/3600 = 0.5, so
                    // latitude is 12.5, latitudeWhole is 12 and latitudeFraction is 50000.
                    double temp = (fVal_LatMin / 60) + (fVal_LatSec / 3600);
                    gpsData.latitude = fVal_LatHr + temp;
                    gpsData.latitudeWhole = (short)fVal_LatHr;

                    double decimalVal = (Math.Round(temp, 5));
                    // The cast truncates toward zero and keeps five decimal places of the
                    // fractional part as an unsigned count.
                    gpsData.latitudeFraction = (uint)(temp * 100000);

                    // For south, latitude and latitudeWhole are negated and latitudeFraction stays
                    // positive, so 12.5 becomes -12.5 with whole -12 and fraction 50000. With a
                    // whole part of 0, the negation leaves 0 and only latitude carries the sign.
                    if (StringIsSouth)
                    {
                        //negative latitude
                        gpsData.latitude = gpsData.latitude * -1;

                        //lat/long can be negative when sent to the unit but short and unsigned int cannot
                        //keep track of the sign withall three units																 
                        gpsData.latitudeWhole = (short)(gpsData.latitudeWhole * -1);

                    }

                    // Longitude
                   StringIsSouth = false;
                    // The flag is reused for the longitude side; any "W" in the reference text
                    // makes the longitude negative.
                    pi = image.GetPropertyItem(GPS_LONG_REF);
                    pValue = System.Text.Encoding.ASCII.GetString(pi.Value).TrimEnd('\0');

                    if (pValue.Contains("W"))
                    {
                        StringIsSouth = true;
                    }

                    // Same three-pair layout as latitude. The else branches reset each part
                    // because the variables still hold the latitude values.
                    pi = image.GetPropertyItem(GPS_LONG);
                    
                    //Hours
                    val_Lat = BitConverter.ToUInt32(pi.Value, 0);
                    val_LatUSB = BitConverter.ToUInt32(pi.Value, 4);          
                    if (0 != val_LatUSB)
                    {
                        fVal_LatHr = (double)val_Lat / val_LatUSB;
                    }
                    else
                    {
                        fVal_LatHr = 0;
                    }

                    //Minutes
                    val_Lat = BitConverter.ToUInt32(pi.Value, 8);
                    val_LatUSB = BitConverter.ToUInt32(pi.Value, 12);                  
                    if (0 != val_LatUSB)
                    {
                        fVal_LatMin = (double)val_Lat / val_LatUSB;
                    }
                    else
                    {
                        fVal_LatMin = 0;
                    }

                    //Seconds
                    val_Lat = BitConverter.ToUInt32(pi.Value, 16);
                    val_LatUSB = BitConverter.ToUInt32(pi.Value, 20);
                    if (0 != val_LatUSB)
                    {
                        fVal_LatSec = (double)val_Lat / val_LatUSB;
                    }
                    else
                    {
                        fVal_LatSec = 0;
                    }

                    // Same arithmetic as latitude: for example, 100/1, 15/1 and 0/1 give 100.25,
                    // whole 100 and fraction 25000.
                    temp = (fVal_LatMin / 60) + (fVal_LatSec / 3600);
                    gpsData.longitude = fVal_LatHr + temp;

                    //short
                    gpsData.longitudeWhole = (short)fVal_LatHr;

                    //uint
                    decimalVal = (Math.Round(temp, 5));
                    gpsData.longitudeFraction = (uint)(temp * 100000);
                    
                    // For west, longitude and longitudeWhole are negated and longitudeFraction
                    // stays positive.
                    if (StringIsSouth)
                    {
                        //short and uint cannot be negative
                        gpsData.longitude *= -1;
                        gpsData.longitudeWhole = (short)(gpsData.longitudeWhole * -1);
                      
                    }  
                }
                catch (Exception)
                {
                    // parse failed
                }
                // Reached both after a full parse and after any caught exception; the method gives
                // the caller no signal of which happened.
                return;
            }
        }


        /// <summary>
        /// Counters for received packets: one per kind of protocol error, one per serial line error
        /// and one for good packets.
        /// </summary>
        public class PacketStats
        {
            public uint errorStx { get; set; }
            public uint errorCrc { get; set; }
            public uint errorMagNum { get; set; }
            public uint errorPktType { get; set; }
            public uint errorSourceDevice { get; set; }
            public uint errorDestDevice { get; set; }
            public uint errorEtx { get; set; }
            public uint goodPkts { get; set; }
            public uint errorFraming { get; set; }
            public uint errorParity { get; set; }
            public uint errorOverrun { get; set; }
            public uint breakInterrupt { get; set; }


            /// <summary>
            /// Zeroes the eight protocol counters; the serial line counters start at 0 as uint
            /// defaults.
            /// </summary>
            public PacketStats()
            {
                errorStx = 0;
                errorCrc = 0;
                errorMagNum = 0;
                errorPktType = 0;
                errorSourceDevice = 0;
                errorDestDevice = 0;
                errorEtx = 0;
                goodPkts = 0;
            }

            private PropertyInfo[] _PropertyInfos = null;
            /// <summary>
            /// Same reflection listing as DeviceInfo.ToString: one "Name: value" line per counter.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                }

                return sb.ToString();
            }
        }
        #endregion

        /// <summary>
        /// Writes when m_logLevel compares greater than or equal to level, and always when level is
        /// FORCE. Each written message goes both to the console and to WriteLLF subscribers.
        /// </summary>
        public void Log(LogLevel level, string log = "")
        {
            if (m_logLevel >= level || level == LogLevel.FORCE)
            {
                Console.WriteLine(log);
                OnWriteLLF(new WriteLLFArgs(log));
            }
        }


        /// <summary>
        /// Values above DATA_BUFFER_SIZE are reduced modulo it; a value equal to or below it is
        /// returned unchanged.
        /// </summary>
        private int NormalizeIsaVersion(int version)
        {
            if (version > DATA_BUFFER_SIZE)
            {
                version = version % DATA_BUFFER_SIZE;
            }
            return version;
        }

        /// <summary>
        /// Sets layout and length for a packet type from a firmware version. Length 0 means the
        /// version is not supported. Layout 0 is also a real layout for several VMS packet types,
        /// so callers must test length, not layout.
        /// </summary>
        private void VersionToLayoutLength(Protocol.PacketType pktType, int version, ref byte layout, ref ushort length)
        {
            // Integer division drops the last digit: 1085 becomes 108, and 11185 becomes 1118.
            int versionTrim = version / 10;
            // VMS and ISA packet types are matched on this normalised value instead of the raw
            // version.
            int versionTrimIsa = NormalizeIsaVersion(version) / 10;
            switch (pktType)
            {
                // Example: version 1085 trims to 108 and gives layout 19 with length 673; 11185
                // trims to 1118 and gives layout 22 with length 823.
                case Protocol.PacketType.PRO_PKT_TYPE_HANDSET_OPTIONS:
                    if ((versionTrim >= 1118) && (versionTrim <= 1119))
                    {
                        layout = 22;
                        length = 823;
                    }
                    else if (versionTrim == 111)
                    {
                        layout = 21;
                        length = 791;
                    }
                    else if ((versionTrim >= 109) && (versionTrim <= 110))
                    {
                        layout = 20;
                        length = 709;
                    }
                    else if (versionTrim == 108)
                    {
                        layout = 19;
                        length = 673;
                    }
                    else if (versionTrim == 107)
                    {
                        layout = 18;
                        length = 655;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                // Trimmed 107-108 gives layout 10; 109-111 or 1118-1119 gives layout 11 with the
                // longer 321-byte length.
                case Protocol.PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS:
                    if (versionTrim <= 108 && versionTrim >= 107)
                    {
                        layout = 10;
                        length = 289;
                    }
                    else if (versionTrim <= 111 && versionTrim >= 109 || (versionTrim <= 1119 && versionTrim >= 1118))
                    {
                        layout = 11;
                        length = 321;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                // Trimmed 100 maps to layout 1, whose 839-byte length is larger than those of the
                // later layouts 7 and 8.
                case Protocol.PacketType.PRO_PKT_TYPE_MMU_OPTIONS:
                    if (versionTrim <= 108 && versionTrim >= 107)
                    {
                        layout = 7;
                        length = 607;
                    }
                    else if ((versionTrim <= 111 && versionTrim >= 109) || (versionTrim <= 1119 && versionTrim >= 1118)
                    )
                    {
                        layout = 8;
                        length = 639;
                    }
                    else if (versionTrim == 100)
                    {
                        layout = 1;
                        length = 839;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                // Trimmed 109 alone gives layout 9; 100, 110, 111 and 1118-1119 share layout 10.
                case Protocol.PacketType.PRO_PKT_TYPE_HANDSET_ENGINEERING:
                    if ((versionTrim <= 108 && versionTrim >= 107))
                    {
                        layout = 8;
                        length = 112;
                    }
                    else if (versionTrim == 109)
                    {
                        layout = 9;
                        length = 188;
                    }
                    else if ((versionTrim == 100) || (versionTrim <= 111 && versionTrim >= 110) || (versionTrim <= 1119 && versionTrim >= 1118))
                    {
                        layout = 10;
                        length = 192;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                // The first test already covers 107-110, so trimmed 110 gets layout 3; only 100,
                // 111 and 1118-1119 reach layout 4.
                case Protocol.PacketType.PRO_PKT_TYPE_DATES:
                    // for some reason we have duplicate numbers 107 and 108
                    if ((versionTrim <= 110 && versionTrim >= 107) || (versionTrim <= 108 && versionTrim >= 107))
                    {
                        layout = 3;
                        length = 20;
                    }
                    else if ((versionTrim == 100) || (versionTrim <= 111 && versionTrim >= 110) || (versionTrim <= 1119 && versionTrim >= 1118))
                    {
                        layout = 4;
                        length = 26;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                //We don't care about the underlying MMU firmware version, just the relative ISA version
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_CONFIG:
                    // All three layouts share a length of 503, so the layout number alone tells
                    // them apart.
                    if ((versionTrimIsa == 10) || (versionTrimIsa == 51))
                    {
                        layout = 0;
                        length = 503;
                    }
                    else if (versionTrimIsa == 11)
                    {
                        layout = 1;
                        length = 503;
                    }
                    else if (versionTrimIsa == 12)
                    {
                        layout = 2;
                        length = 503;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_CONFIG:
                    // Each normalised version has its own length: 40 gives 67, 41 gives 71 and 42
                    // gives 82.
                    if (versionTrimIsa == 40)
                    {
                        layout = 0;
                        length = 67;
                    }
                    else if (versionTrimIsa == 41)
                    {
                        layout = 1;
                        length = 71;
                    }
                    else if (versionTrimIsa == 42)
                    {
                        layout = 2;
                        length = 82;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_OVERRIDE_LIMITS:
                    // The three supported versions share layout 0 and length 47.
                    if ((versionTrimIsa == 40) || (versionTrimIsa == 41) || (versionTrimIsa == 42))
                    {
                        layout = 0;
                        length = 47;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_SERVICE_INFO_LEGACY:
                    // The legacy service-info packet is accepted only at normalised version 11,
                    // with length 173.
                    if (versionTrimIsa == 11)
                    {
                        layout = 0;
                        length = 173;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_SERVICE_INFO:
                    // The newer service-info packet is accepted only at normalised version 12,
                    // with length 175 and layout 1.
                    if (versionTrimIsa == 12)
                    {
                        layout = 1;
                        length = 175;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_SERVER_CONFIG:
                    // Versions 11 and 12 share one 211-byte layout.
                    if ((versionTrimIsa == 11) || (versionTrimIsa == 12))
                    {
                        layout = 0;
                        length = 211;
                    }
                    else
                    {
                        layout = 0;
                        length = 0;
                    }
                    break;
                default:
                    // Any other packet type is reported as unsupported.
                    layout = 0;
                    length = 0;
                    break;
            }
        }
        /// <summary>
        /// Returns the bootloader firmware version stored in the boot status of the matching
        /// device, or -1 for other device types. The MMU bootloader reads the PamV3 controller
        /// status, and the VMSM bootloader always returns 123456.
        /// </summary>
        int GetBootVersion(Protocol.DeviceType device)
        {
            int dev_version = -1;
            switch (device)
            {
                case Protocol.DeviceType.PRO_HANDSET_BOOTLOADER_DEVICE:
                    dev_version = m_HandsetBootStatus.bootFwVersion;
                    break;
                case Protocol.DeviceType.PRO_RELAY_BOOTLOADER_DEVICE:
                    dev_version = m_RelayBootStatus.bootFwVersion;
                    break;
                case Protocol.DeviceType.PRO_CAMERA_BOOTLOADER_DEVICE:
                    dev_version = m_CameraBootStatus.bootFwVersion;
                    break;
                case Protocol.DeviceType.PRO_RTU_BOOTLOADER_DEVICE:
                    dev_version = m_RtuBootStatus.bootFwVersion;
                    break;
                case Protocol.DeviceType.PRO_MMU_BOOTLOADER_DEVICE:
                    dev_version = m_PamV3ControllerBootStatus.bootFwVersion;
                    break;
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_DEVICE:
                    dev_version = m_PamV3SamplerBootStatus.bootFwVersion;
                    break;
                case Protocol.DeviceType.PRO_VMSM_BOOTLOADER_DEVICE:
                    dev_version = 123456;
                    break;

                default:
                    dev_version = -1;
                    break;
            }
            return dev_version;
        }

        //Unknown devices or periods of ambiguity return false here
        public bool IsamServiceInfoIsLegacy()
        {
            // A normalised version of 0 is treated as unknown. Unit info is requested once and the
            // version read again; if it is still 0, the non-legacy layout is chosen.
            int vmsmVersion = GetDeviceVersion(Protocol.DeviceType.PRO_VMSM_DEVICE);
            int vmsmVersionIsa = NormalizeIsaVersion(vmsmVersion);
            if (vmsmVersionIsa == 0)
            {
                //request unit Info to find the VMSM Version
                Log(LogLevel.DEBUG, "VMSM Version unknown requesting Unit Info.");
                VmsGetUnitInfo();
                vmsmVersion = GetDeviceVersion(Protocol.DeviceType.PRO_VMSM_DEVICE);
                vmsmVersionIsa = NormalizeIsaVersion(vmsmVersion);
                if (vmsmVersionIsa == 0)
                {
                    Log(LogLevel.DEBUG, "Failed to get VMSM Unit Info, using non-legacy path");
                    return false;
                }
            }

            // The comparison uses the normalised version, while the log message prints the raw
            // version.
            if (vmsmVersionIsa <= VMSM_SERVICE_INFO_LEGACY_MAX_VERSION)
            {
                Log(LogLevel.DEBUG, "Use Legacy ISA Service Info layout for VMSM firmware version " + vmsmVersion.ToString());
                return true;
            }
            else
            {
                Log(LogLevel.DEBUG, "Use New ISA Service Info layout for VMSM firmware version " + vmsmVersion.ToString());
                return false;
            }
        }

        /// <summary>
        /// Any device reporting version 1070 or above expects an acknowledgement. Below that, only
        /// the listed sampler, MMU, VMSM and ISAM device types do; for example, a device at 1060
        /// that is not listed returns false.
        /// </summary>
        bool CommandAckExpected(Protocol.DeviceType device)
        {
            //Starting in firmware version 10.7, diagnostic commands always get a command ack from the PamV3 and VMSM
            if (GetDeviceVersion(device) >= 1070)
            {
                return true;
            }
            switch (device)
            {
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE:
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_APPLICATION_DEVICE:
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_DEVICE:
                case Protocol.DeviceType.PRO_MMU_BOOTLOADER_DEVICE:
                case Protocol.DeviceType.PRO_MMU_BOOTLOADER_APPLICATION_DEVICE:
                case Protocol.DeviceType.PRO_MMU_BASE_DEVICE:
                case Protocol.DeviceType.PRO_VMSM_DEVICE:
                case Protocol.DeviceType.PRO_VMSM_BOOTLOADER_DEVICE:
                case Protocol.DeviceType.PRO_ISAM_DEVICE:
                case Protocol.DeviceType.PRO_ISAM_BOOTLOADER_DEVICE:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// True for the ISAM and VMSM devices and their bootloaders, and false for every other
        /// device type.
        /// </summary>
        bool IsIsaDevice(Protocol.DeviceType device)
        {
            if (device == Protocol.DeviceType.PRO_ISAM_DEVICE || device == Protocol.DeviceType.PRO_ISAM_BOOTLOADER_DEVICE || device == Protocol.DeviceType.PRO_VMSM_DEVICE || device == Protocol.DeviceType.PRO_VMSM_BOOTLOADER_DEVICE)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Holds firmware information for six remote slots: relay, camera and RTU, each with an A
        /// and a B unit.
        /// </summary>
        public class RemoteFirmwareInfo
        {

            /// <summary>
            /// The implicit values run from 0 for NONE to 7 for NUM_DEVICES, so the six devices are
            /// 1 to 6, and INVALID and UNINITIALIZED are aliases of 0 and 7.
            /// </summary>
            public enum RemoteDevice : ushort
            {
                REMOTE_FIRMWARE_DEVICE_NONE,
                REMOTE_FIRMWARE_DEVICE_RELAY_A,
                REMOTE_FIRMWARE_DEVICE_RELAY_B,
                REMOTE_FIRMWARE_DEVICE_CAMERA_A,
                REMOTE_FIRMWARE_DEVICE_CAMERA_B,
                REMOTE_FIRMWARE_DEVICE_RTU_A,
                REMOTE_FIRMWARE_DEVICE_RTU_B, 
                REMOTE_FIRMWARE_NUM_DEVICES,
                // Bounds of the real slots: only values strictly between these two are devices.
                REMOTE_FIRMWARE_DEVICE_INVALID = REMOTE_FIRMWARE_DEVICE_NONE,
                REMOTE_FIRMWARE_DEVICE_UNINITIALIZED = REMOTE_FIRMWARE_NUM_DEVICES
            }

            /// <summary>
            /// Version, device slot and checksum for one remote unit; all start at 0, so device
            /// reads as REMOTE_FIRMWARE_DEVICE_NONE until set.
            /// </summary>
            public class FirmwareInfo
            {
                public ushort version { get; set; }
                public RemoteDevice device { get; set; }

                public uint checksum { get; set; }

                private PropertyInfo[] _PropertyInfos = null;
                /// <summary>
                /// Lists each property as "Name: value"; a non-string enumerable property also
                /// lists its elements with an index. A dashed line ends the block.
                /// </summary>
                public override string ToString()
                {
                    if (_PropertyInfos == null)
                        _PropertyInfos = this.GetType().GetProperties();

                    var sb = new StringBuilder();

                    foreach (var info in _PropertyInfos)
                    {
                        var value = info.GetValue(this, null) ?? "(null)";
                        sb.AppendLine(info.Name + ": " + value.ToString());
                        if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                        {
                            int ind = 0;
                            foreach (var element in (value as System.Collections.IEnumerable))
                            {
                                sb.AppendLine(ind++ + ": " + element.ToString());
                            }
                        }
                    }
                    sb.AppendLine("----------------------------------------------------------------------");
                    return sb.ToString();
                }
            }

            public FirmwareInfo relayA { get; set; }
            public FirmwareInfo relayB { get; set; }
            public FirmwareInfo cameraA { get; set; }
            public FirmwareInfo cameraB { get; set; }
            public FirmwareInfo rtuA { get; set; }
            public FirmwareInfo rtuB { get; set; }
            /// <summary>
            /// All six slots start non-null, so ToString can print each slot without a null check.
            /// </summary>
            public RemoteFirmwareInfo()
            {
                relayA  = new FirmwareInfo();
                relayB  = new FirmwareInfo();
                cameraA = new FirmwareInfo();
                cameraB = new FirmwareInfo();
                rtuA    = new FirmwareInfo();
                rtuB    = new FirmwareInfo();
            }
            private PropertyInfo[] _PropertyInfos = null;
            /// <summary>
            /// Each slot prints through FirmwareInfo.ToString, which ends with its own dashed line,
            /// and the outer listing then adds one more.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int ind = 0;
                        foreach (var element in (value as System.Collections.IEnumerable))
                        {
                            sb.AppendLine(ind++ + ": " + element.ToString());
                        }
                    }
                }
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
        }

    }
}
