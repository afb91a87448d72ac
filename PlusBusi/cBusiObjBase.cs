using System;
using System.Collections.Generic;
using System.Reflection;
using Newtonsoft.Json;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>
    /// Root of the business objects: the jurisdiction and the settings an object works with, and
    /// the choice of a jurisdiction's own subclass (each jurisdiction part's classes carry
    /// XmlType("NAMESPACE.Class") and derive from the PlusBusi class of the same name).
    /// </summary>
    [Serializable]
    public class cBusiObjBase : cObject
    {
        /// <summary>
        /// Namespace (and assembly) of each jurisdiction's part, as its classes tell it: FL reports
        /// DHSMV (FENNEVIK), AZ reports (MELTAVIK), Ontario's ARIS check (BELVIZA), MN grants
        /// (SELTEZA), the MD licence check (MELTEVIK), SC reports (RENVIRA), WI reports (JALRARA),
        /// NM reports (PRITERIX), CT reports (SELRILIN), AK reports (SELLEVEX), CA interlock cups
        /// (BELTEVIO) and WA client lists (BRAMENIA).
        /// </summary>
        private static readonly Dictionary<string, string> sm_JurNamespaces = new Dictionary<string, string>
        {
            { "FL", "FENNEVIK" }, { "AIAZ", "MELTAVIK" }, { "LION", "BELVIZA" }, { "MN", "SELTEZA" },
            { "NIMD", "MELTEVIK" }, { "NISC", "RENVIRA" }, { "NIWI", "JALRARA" }, { "NM", "PRITERIX" },
            { "CT", "SELRILIN" }, { "AK", "SELLEVEX" }, { "AICA", "BELTEVIO" }, { "IICA", "BELTEVIO" },
            { "CAAlamedaARS", "BELTEVIO" }, { "WA", "BRAMENIA" },
        };

        [NonSerialized]
        private cJurisdictionInfo m_oJurInfo;
        [NonSerialized]
        private cConfigInfo m_oConfigInfo;

        public cBusiObjBase()
        {
        }

        public cBusiObjBase(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null)
        {
            SetJurInfo(oJurInfo, oConfigInfo);
        }

        public cJurisdictionInfo JurInfo()
        {
            return m_oJurInfo;
        }

        /// <summary>The settings given at construction, else this program's (PlusBaseDb, ConfigMode).</summary>
        public cConfigInfo ConfigInfo()
        {
            if (m_oConfigInfo == null)
                m_oConfigInfo = new cConfigInfo(Assembly.GetExecutingAssembly(), "ConfigMode", "PlusBaseDb", ConfigSource.UseDefault);
            return m_oConfigInfo;
        }

        protected void SetJurInfo(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
        {
            m_oJurInfo = oJurInfo;
            m_oConfigInfo = oConfigInfo;
        }

        /// <summary>The jurisdiction's own subclass of tBase (same class name in its part), else tBase.</summary>
        public static Type GetJurType(Type tBase, cJurisdictionInfo oJurInfo)
        {
            string sNamespace;
            if (oJurInfo == null || !sm_JurNamespaces.TryGetValue(oJurInfo.JurisdictionID.ToString(), out sNamespace))
                return tBase;
            Type tJur = Type.GetType(sNamespace + "." + tBase.Name + ", " + sNamespace, false);
            return tJur != null && tBase.IsAssignableFrom(tJur) ? tJur : tBase;
        }

        /// <summary>Reads an object the web service sent (cObject.ToJSON) into the jurisdiction's own subclass of T.</summary>
        public static T FromSerialJur<T>(string sSerial, cJurisdictionInfo oJurInfo) where T : cBusiObjBase
        {
            T oObj = (T)JsonConvert.DeserializeObject(sSerial, GetJurType(typeof(T), oJurInfo));
            oObj.m_oJurInfo = oJurInfo;
            return oObj;
        }
    }
}
