/*
 * Picks and builds a device handler for an FC100, FC200 or FC250 unit. The three Get methods
 * construct one model directly. GetDeviceUnknown first trusts a given serial number, then probes
 * for an FC250, then connects over the serial link to read the unit's serial number. Serial
 * numbers are mapped to models by their first two letters.
 */
using System;

namespace PlusDeviceHandler
{
    public static class cDeviceFactory 
    {
        public static PlusDeviceHandler.Device GetFC100(PlusClientData.IClientData oClientData)
        {
            return new PlusDeviceHandler.FC100(oClientData);
        }

        public static PlusDeviceHandler.Device GetFC200(PlusClientData.IClientData oClientData)
        {
            return new PlusDeviceHandler.FC200(oClientData);
        }

        public static PlusDeviceHandler.Device GetFC250(PlusClientData.IClientData oClientData, bool scanPorts)
        {
            return new PlusDeviceHandler.FC250(oClientData, scanPorts);
        }

        /// <summary>
        /// Returns null when no step identifies a device. The FC250 probe and the serial connection
        /// are tried one after another, and each is disconnected before moving on or returning.
        /// </summary>
        public static PlusDeviceHandler.Device GetDeviceUnknown(PlusClientData.IClientData oClientData, string sSerial="")
        {
            // A serial shorter than two characters skips straight to probing, because ParseSerial
            // takes a two-character prefix.
            if (!String.IsNullOrEmpty(sSerial) && sSerial.Length >= 2)
            {
                // if a serial number was given, return the device the corresponds to it
                PlusDeviceHandler.Device parsed = ParseSerial(oClientData, sSerial);
                // An unrecognised prefix is not final: detection falls through to probing the
                // hardware.
                if (parsed != null)
                {
                    return parsed;
                }
            }

            // Otherwise, try to figure out what we're connected to.
            // First try FC250
            bool sucess = false;
            // This handler is created with port scanning on. If the probe finds a device, the same
            // instance is returned still connected.
            PlusDeviceHandler.FC250 fc250 = new FC250(oClientData, true);
            try
            {
                if (fc250.Any250DeviceConnected(false))
                {
                    return fc250;
                }
            }
            catch (Exception)
            { }
            // Reached when the probe finds nothing or throws, since the catch swallows every
            // exception.
            fc250.Disconnect();

            // now try 1-wire
            sucess = false;
            SerDeviceComm.cDevice_Control _oSerialDevice = new SerDeviceComm.cDevice_Control();
            // Connect by serial number requires it, so just give it the first
            // FTDI port now list by description.  v2.18 change, try to use 
            // device Comm setting if USB setting if available.
            if (oClientData.SettingsGeneral.HandsetComm == "USB")
            {
                // In USB mode the first listed port name is used. If no ports are listed, no
                // connection is attempted.
                string[] portNames = System.IO.Ports.SerialPort.GetPortNames();
                if (portNames.Length > 0)
                    sucess = _oSerialDevice.Connect(new SerDeviceComm.cFtdiSerialPort(portNames[0]),
                                                    "AM", oClientData.SettingsGeneral.LLFDirectory, false, false, true);
            }
            else
            {
                // Outside USB mode, HandsetComm is used as the port name. The caller's sSerial is
                // passed on here and may be empty.
                sucess = _oSerialDevice.Connect(new SerDeviceComm.cFtdiSerialPort(oClientData.SettingsGeneral.HandsetComm),
                                                sSerial, oClientData.SettingsGeneral.LLFDirectory, false, false, true);
            }
            if (sucess)
            {
                string serial = _oSerialDevice.SerialNumber;
                if (!string.IsNullOrWhiteSpace(serial) && serial.Length >= 2)
                {
                    // The handler built next holds no reference to this link, so it is closed
                    // before parsing.
                    _oSerialDevice.Disconnect();

                    var parsed = ParseSerial(oClientData, serial);
                    if (parsed == null)
                        _oSerialDevice.Disconnect();

                    return parsed;
                }
            }
            _oSerialDevice.Disconnect();

            return null;
        }

        private static PlusDeviceHandler.Device ParseSerial(PlusClientData.IClientData oClientData, string sSerial)
        {
            // The match ignores case, so "fk1234" becomes "FK" and yields an FC200. The caller
            // must ensure the string has at least two characters, or Substring throws.
            switch (sSerial.Substring(0, 2).ToUpper())
            {
                case "FC":
                case "SC":
                case "DC":
                case "IC":
                case "LC":
                case "FR":
                case "WR":
                case "IF":
                case "FI":
                case "IH":
                case "FH":
                case "WH":
                case "FW":
                case "HW":
                case "LW":
                case "LN":
                case "FS":
                case "HM":
                    return new PlusDeviceHandler.FC100(oClientData);
                case "FK":
                case "RE":
                case "MB":
                case "HB":
                case "DB":
                    return new PlusDeviceHandler.FC200(oClientData);
            }

            // Any other prefix, for example "ZZ", gives null.
            return null;
        }
    }
}
