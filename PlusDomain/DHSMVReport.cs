using System;
using System.Collections.Generic;
using System.Linq;

namespace PlusDomain
{
    [Serializable]
    public class DHSMVReportDO
    {
        public int DHSMVReportID { get; set; }
        public int? EventLogID { get; set; }
        public int DHSMVReportTypeID { get; set; }
        public short? DHSMVReturnCodeID { get; set; }
        public string RptFile { get; set; }
        public string RptText { get; set; }

        /// <summary>The width of a report record (the text stored in RptText).</summary>
        public const int k_iRecordLength = 551;

        /// <summary>One field of a fixed-width report record: its shown name, the data property it is filled from, its width.</summary>
        [Serializable]
        public class FieldDef
        {
            public string m_sName;
            public string m_sPropName;
            public int m_iLength;

            public FieldDef(string sName, string sPropName, int iLength)
            {
                m_sName = sName;
                m_sPropName = sPropName;
                m_iLength = iLength;
            }
        }

        /// <summary>
        /// The fields of a record of the report type, in order. Every record starts with its two-digit type;
        /// a comment record carries the comment in the rest of the record. The agency's other fields are not
        /// known to this code, so no other layout lists them.
        /// </summary>
        public static List<FieldDef> GetFieldDefinitions(PlusDomain.DHSMVReportTypeID iReportType)
        {
            List<FieldDef> colFields = new List<FieldDef> { new FieldDef("Rectype", "Rectype", 2) };
            if (iReportType == PlusDomain.DHSMVReportTypeID.Comment)
                colFields.Add(new FieldDef("Comments", "Comments", k_iRecordLength - 2));
            return colFields;
        }

        /// <summary>The text as the field holds it: cut or padded with blanks to the field's width.</summary>
        public static string GetValidFieldText(FieldDef oField, string sText)
        {
            sText = sText ?? "";
            return sText.Length > oField.m_iLength ? sText.Substring(0, oField.m_iLength) : sText.PadRight(oField.m_iLength);
        }

        /// <summary>Where the field at iIndex starts in the record.</summary>
        public static int GetFieldOffset(List<FieldDef> colFields, int iIndex)
        {
            return colFields.Take(iIndex).Sum(x => x.m_iLength);
        }

        /// <summary>The index of the field named sName (-1 when the layout has none) and, in iOffset, where it starts.</summary>
        public static int GetFieldIndexByName(List<FieldDef> colFields, string sName, out int iOffset)
        {
            int iIndex = colFields.FindIndex(x => x.m_sName == sName);
            iOffset = iIndex < 0 ? -1 : GetFieldOffset(colFields, iIndex);
            return iIndex;
        }

        /// <summary>The trimmed value of the field named sName in the record; null when its layout (colFields, else the record type's) has no such field.</summary>
        public static string GetFieldValueByName(string sRawLine, string sName, List<FieldDef> colFields)
        {
            colFields = colFields ?? GetFieldDefinitions((PlusDomain.DHSMVReportTypeID)Convert.ToInt32(sRawLine.Substring(0, 2)));
            int iOffset;
            int iIndex = GetFieldIndexByName(colFields, sName, out iOffset);
            if (iIndex < 0 || iOffset >= sRawLine.Length)
                return null;
            return sRawLine.Substring(iOffset, Math.Min(colFields[iIndex].m_iLength, sRawLine.Length - iOffset)).Trim();
        }
    }

    public class DHSMVReport : DHSMVReportDO
    {
        public virtual DHSMVReturnCode DHSMVReturnCode { get; set; }
        public virtual EventLog EventLog { get; set; }
    }
}
