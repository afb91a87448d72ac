using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using UglyToad.PdfPig.Content;
using UglyToad.PdfPig.Core;
using UglyToad.PdfPig.Fonts.Standard14Fonts;
using UglyToad.PdfPig.Writer;

namespace PlusReportCommon
{
    /// <summary>
    /// Collects PDF documents (as streams) and merges them, in the order added, into one file; converts an RTF
    /// document (a filled template) to PDF.
    /// </summary>
    public class cPDFHelper
    {
        private readonly List<Stream> m_colPDFStreams = new List<Stream>();

        /// <param name="colPDFStreams">PDF documents to start with; null for none.</param>
        public cPDFHelper(IEnumerable<Stream> colPDFStreams)
        {
            if (colPDFStreams != null)
                m_colPDFStreams.AddRange(colPDFStreams);
        }

        public void AddPDFStream(Stream oPDF)
        {
            m_colPDFStreams.Add(oPDF);
        }

        public int Count()
        {
            return m_colPDFStreams.Count;
        }

        /// <summary>Writes all documents added, one after the other, as one PDF file.</summary>
        public void MergeToFile(string sFilePath)
        {
            List<byte[]> colDocs = m_colPDFStreams.Select(s =>
            {
                using (var oMem = new MemoryStream())
                {
                    s.CopyTo(oMem);
                    return oMem.ToArray();
                }
            }).ToList();
            File.WriteAllBytes(sFilePath, PdfMerger.Merge(colDocs));
        }

        /// <summary>The text of an RTF document laid out as a PDF (Helvetica 10 pt on Letter pages).</summary>
        public static byte[] ConvertRtfToPdfBytes(string sRtf)
        {
            var oBuilder = new PdfDocumentBuilder();
            PdfDocumentBuilder.AddedFont oFont = oBuilder.AddStandard14Font(Standard14Font.Helvetica);
            PdfPageBuilder oPage = null;
            double y = 0;
            foreach (string sLine in Wrap(RtfToText(sRtf), 95))
            {
                if (oPage == null || y < 40)
                {
                    oPage = oBuilder.AddPage(PageSize.Letter);
                    y = 750;
                }
                oPage.AddText(sLine, 10, new PdfPoint(40, y), oFont);
                y -= 13;
            }
            if (oPage == null)
                oBuilder.AddPage(PageSize.Letter);
            return oBuilder.Build();
        }

        /// <summary>Paragraphs broken into lines of at most iWidth characters at spaces; tabs become spaces and
        /// characters the standard font can't show become '?'.</summary>
        private static IEnumerable<string> Wrap(string sText, int iWidth)
        {
            foreach (string sPara in sText.Replace("\t", "    ").Split('\n'))
            {
                string s = new string(sPara.Select(c => c < 32 || c > 255 ? '?' : c).ToArray());
                do
                {
                    int n = s.Length <= iWidth ? s.Length : s.LastIndexOf(' ', iWidth) > 0 ? s.LastIndexOf(' ', iWidth) : iWidth;
                    yield return s.Substring(0, n);
                    s = s.Substring(n).TrimStart(' ');
                } while (s.Length > 0);
            }
        }

        /// <summary>The plain text of an RTF document: paragraph and line marks become new lines; font, colour,
        /// style and info tables, pictures and ignorable destinations are left out.</summary>
        private static string RtfToText(string sRtf)
        {
            var sb = new StringBuilder();
            var stkSkip = new Stack<bool>();
            bool bSkip = false;
            Encoding oAnsi = Encoding.GetEncoding(1252);
            for (int i = 0; i < sRtf.Length; i++)
            {
                char c = sRtf[i];
                if (c == '{')
                    stkSkip.Push(bSkip);
                else if (c == '}')
                    bSkip = stkSkip.Count > 0 && stkSkip.Pop();
                else if (c == '\r' || c == '\n')
                    continue;
                else if (c != '\\' || i + 1 >= sRtf.Length)
                {
                    if (!bSkip)
                        sb.Append(c);
                }
                else if (!char.IsLetter(sRtf[++i]))
                {
                    char s = sRtf[i];
                    if (s == '*')
                        bSkip = true;
                    else if (s == '\'' && i + 2 < sRtf.Length)
                    {
                        if (!bSkip)
                            sb.Append(oAnsi.GetString(new[] { Convert.ToByte(sRtf.Substring(i + 1, 2), 16) }));
                        i += 2;
                    }
                    else if (!bSkip && (s == '\\' || s == '{' || s == '}'))
                        sb.Append(s);
                    else if (!bSkip && s == '~')
                        sb.Append(' ');
                }
                else
                {
                    int iStart = i;
                    while (i < sRtf.Length && char.IsLetter(sRtf[i])) i++;
                    string sWord = sRtf.Substring(iStart, i - iStart);
                    int iParamStart = i;
                    if (i < sRtf.Length && sRtf[i] == '-') i++;
                    while (i < sRtf.Length && char.IsDigit(sRtf[i])) i++;
                    string sParam = sRtf.Substring(iParamStart, i - iParamStart);
                    // a space ends the control word and is part of it
                    if (i >= sRtf.Length || sRtf[i] != ' ')
                        i--;
                    switch (sWord)
                    {
                        case "par": case "line": case "page": if (!bSkip) sb.Append('\n'); break;
                        case "tab": if (!bSkip) sb.Append('\t'); break;
                        case "u":
                            if (!bSkip) sb.Append((char)(short)int.Parse(sParam));
                            // the one-character fallback after \uN
                            if (i + 1 < sRtf.Length && sRtf[i + 1] != '\\' && sRtf[i + 1] != '{' && sRtf[i + 1] != '}') i++;
                            break;
                        case "fonttbl": case "colortbl": case "stylesheet": case "info": case "pict": case "object": case "header": case "footer":
                            bSkip = true; break;
                    }
                }
            }
            return sb.ToString().TrimEnd('\n');
        }
    }
}
