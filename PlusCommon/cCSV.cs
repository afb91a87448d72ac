using System.Collections.Generic;
using System.Text;

namespace PlusCommon
{
    public class cCSV
    {
        /// <summary>
        /// The fields of one comma-separated line. A field in double quotes may hold commas, and "" in it
        /// stands for one quote; the quotes around it are removed. E.g. a,"b,""c""",d gives a | b,"c" | d.
        /// </summary>
        public static List<string> Decode(string sLine)
        {
            var aFields = new List<string>();
            var sb = new StringBuilder();
            bool bQuoted = false;
            string s = sLine ?? "";
            for (int i = 0; i < s.Length; i++)
            {
                char c = s[i];
                if (bQuoted)
                {
                    if (c == '"' && i + 1 < s.Length && s[i + 1] == '"') { sb.Append('"'); i++; }
                    else if (c == '"') bQuoted = false;
                    else sb.Append(c);
                }
                else if (c == '"') bQuoted = true;
                else if (c == ',') { aFields.Add(sb.ToString()); sb.Clear(); }
                else sb.Append(c);
            }
            aFields.Add(sb.ToString());
            return aFields;
        }
    }
}
