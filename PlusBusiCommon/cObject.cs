using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using Newtonsoft.Json;

namespace PlusBusiCommon
{
    /// <summary>
    /// Base of objects sent to and from the web service, and the helpers that turn objects into
    /// text: JSON for the service (ToJSON, read back by FromSerial/FromSerialList), XML files for the
    /// reports (ToFileXML).
    /// </summary>
    [Serializable]
    public class cObject
    {
        public static string ToJSON(object oValue)
        {
            return JsonConvert.SerializeObject(oValue);
        }

        /// <summary>This object as JSON.</summary>
        public string ToJSON()
        {
            return ToJSON(this);
        }

        /// <summary>The object a ToJSON text (or the service's JSON answer) holds.</summary>
        public static T FromSerial<T>(string sSerial)
        {
            return JsonConvert.DeserializeObject<T>(sSerial);
        }

        /// <summary>The list a ToJSON text (or the service's JSON answer) holds.</summary>
        public static List<T> FromSerialList<T>(string sSerial)
        {
            return JsonConvert.DeserializeObject<List<T>>(sSerial);
        }

        /// <summary>The list of the items a service answered as an array (null stays null).</summary>
        public static List<T> FromSerialList<T>(T[] aItems)
        {
            return aItems == null ? null : new List<T>(aItems);
        }

        /// <summary>Writes the object (or list) as XML to the file, replacing it; reports read the file as their data.</summary>
        public static void ToFileXML(string sPath, object oValue)
        {
            using (var oWriter = new StreamWriter(sPath, false))
                new XmlSerializer(oValue.GetType()).Serialize(oWriter, oValue);
        }
    }
}
