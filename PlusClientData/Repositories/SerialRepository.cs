using System;
using System.Collections.Generic;

namespace PlusClientData.Repositories {
    /// <summary>The units looked up on the back end during one service: serial and unit type.</summary>
    public class SerialRepository {
        public Dictionary<string, int> Units { get; } = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
    }

    /// <summary>Looks units up on the back end.</summary>
    public class RemoteAccess {
        private readonly IClientData m_oClientData;

        public RemoteAccess(IClientData oClientData) {
            m_oClientData = oClientData;
        }

        /// <summary>Whether the back end holds the unit; a unit found is kept in the repository with its type.</summary>
        public bool GetSerialFile(GalvoNia.DataWebSession oSession, SerialRepository oRepository, string sSerialNumber) {
            if (oRepository.Units.ContainsKey(sSerialNumber)) return true;
            int iJurisdictionID = (int)m_oClientData.GetJurisdictionID();
            if (!m_oClientData.LSWebService.IID_VerifyUnit_Exists(oSession, sSerialNumber, iJurisdictionID)) return false;
            oRepository.Units[sSerialNumber] = m_oClientData.LSWebService.IID_GetUnitType(sSerialNumber, iJurisdictionID);
            return true;
        }
    }
}
