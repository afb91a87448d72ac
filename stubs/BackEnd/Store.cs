// Stand-in for the back end's database: the seed data (seed.json) and everything the services
// store since, kept as one JSON state file.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace BackEnd {
    public class Store {
        private readonly string m_sStatePath;
        private readonly JObject m_oData;
        public readonly object Lock = new object();

        /// <summary>The state file's data, or the seed's when there is no state file yet; a table the state file lacks comes from the seed.</summary>
        public Store(string sSeedPath, string sStatePath) {
            m_sStatePath = sStatePath;
            JObject oSeed = JObject.Parse(File.ReadAllText(sSeedPath));
            m_oData = File.Exists(sStatePath) ? JObject.Parse(File.ReadAllText(sStatePath)) : oSeed;
            foreach (JProperty oTable in oSeed.Properties().Where(x => m_oData[x.Name] == null).ToList())
                m_oData[oTable.Name] = oTable.Value;
        }

        public string DataDir { get { return Path.GetDirectoryName(Path.GetFullPath(m_sStatePath)); } }

        public JToken Item(string sName) {
            return m_oData[sName];
        }

        /// <summary>The table's rows (a new empty table when it has none yet).</summary>
        public JArray Table(string sName) {
            if (!(m_oData[sName] is JArray oTable)) m_oData[sName] = oTable = new JArray();
            return oTable;
        }

        public IEnumerable<JObject> Rows(string sName) {
            return Table(sName).OfType<JObject>();
        }

        public IEnumerable<JObject> Rows(string sName, string sField, object oValue) {
            string sValue = Convert.ToString(oValue);
            return Rows(sName).Where(r => string.Equals((string)r[sField], sValue, StringComparison.OrdinalIgnoreCase));
        }

        public JObject Find(string sName, string sField, object oValue) {
            return Rows(sName, sField, oValue).FirstOrDefault();
        }

        /// <summary>One more than the highest ID in the table's field.</summary>
        public long NextID(string sName, string sField, long lFirst = 1) {
            return Math.Max(lFirst, Rows(sName).Select(r => (long?)r[sField] ?? 0).DefaultIfEmpty(0).Max() + 1);
        }

        public JObject Add(string sName, object oRow) {
            JObject oObj = oRow as JObject ?? JObject.FromObject(oRow);
            Table(sName).Add(oObj);
            return oObj;
        }

        public void Save() {
            File.WriteAllText(m_sStatePath, m_oData.ToString(Formatting.Indented));
        }

        /// <summary>The row as an object of T (same-named members; values that do not fit are left out).</summary>
        public static T As<T>(JToken oRow) {
            var oSerializer = JsonSerializer.Create(new JsonSerializerSettings { Error = (s, e) => e.ErrorContext.Handled = true });
            return oRow == null ? default(T) : oRow.ToObject<T>(oSerializer);
        }

        public static List<T> AsList<T>(IEnumerable<JToken> colRows) {
            return colRows.Select(As<T>).ToList();
        }

        /// <summary>Appointment rows as the back end gives them: each with its client's "FirstName LastName" as ClientFullName.</summary>
        public List<PlusDataTransfer.cAppointmentDR> Appointments(IEnumerable<JToken> colRows) {
            List<PlusDataTransfer.cAppointmentDR> colAppts = AsList<PlusDataTransfer.cAppointmentDR>(colRows);
            foreach (var a in colAppts) { JObject c = Find("Clients", "ClientID", a.ClientID); a.ClientFullName = c == null ? null : c["FirstName"] + " " + c["LastName"]; }
            return colAppts;
        }
    }
}
